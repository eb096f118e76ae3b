' Builds a per-class list of pupils with ASE and NEE for the selected class or classes, then
' writes an RGPD log of whose sensitive fields were shown. The parameterless Print checks that a
' class is chosen, stores the user entity, caller IP and view label in fields, resets the id list
' and opens the pre-print dialog. Its callback Print(data) adds one page per class through
' ImprimeRelacaoTurma and publishes them together. It then logs every pupil and enrolment id that
' ImprimeRelacaoTurma collected from the rows it fed to the reports.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles.RGPD
Imports Relatorios.Alunos

Public Class EB058b
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    Private _send As Boolean = True
    ''' <summary>
    ''' Visual Basic names are case-insensitive, so the _pdf assigned in Print(data) is this
    ''' auto-property's backing field; it holds what PublishWithFileName returns.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    ''' <summary>
    ''' These fields are set in Print() before the dialog opens and read later by SaveRGPDLog, so
    ''' the log carries the user, IP and view captured at request time.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Gets one pair per data row across all printed classes, with no de-duplication. It is
    ''' recreated on each Print(), so Print(data) relies on Print() having run first.
    ''' </summary>
    Private _idsAlunosMatriculas As List(Of IdsAlunoMatricula)

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB058b")
        ButtonToolTip = "Relação de Turma com ASE e NEE (2º, 3º Ciclo e CEF)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.SegundoCicloDoEnsinoBasico,
            NivelEnsino.TerceiroCicloDoEnsinoBasico,
            NivelEnsino.CursoEFACompleto,
            NivelEnsino.ProgramInovarAprender,
            NivelEnsino.PercursosCurricularesAlternativos,
            NivelEnsino.ArteEspecializadadoCantoNivelIV
            }
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded member starts at False, so callers can index any key; only Turma and
    ''' Turmas are then requested.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim needs = New Dictionary(Of ReportDataNeeded, Boolean)
            Dim d = GetType(ReportDataNeeded)

            For Each value As ReportDataNeeded In [Enum].GetValues(d)
                needs(value) = False
            Next

            needs(ReportDataNeeded.Turma) = True
            needs(ReportDataNeeded.Turmas) = True

            Return needs
        End Get
    End Property

    Private Sub Print()
        Dim sh = SessionHelper.GetFromSession
        ' A run needs either a non-zero FK_Turma or a multi-selection; with both empty it warns
        ' and stops before any state is set.
        If sh.Report.FK_Turma = 0 AndAlso sh.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Else
            _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
            _ip = UI.General.GetCallerIP(Me)
            _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"
            _idsAlunosMatriculas = New List(Of IdsAlunoMatricula)
            PrePrint.Open(AddressOf Print, PrePrint.Opcao.DiaCalculoIdade, PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.NomeAlunoAbreviado)
        End If
    End Sub

    Private Sub Print(data As PrePrintDTO)
        Dim sh = SessionHelper.GetFromSession
        ' A multi-selection wins: with Turmas holding keys 12 and 15, two pages are built and
        ' FK_Turma is ignored.
        If sh.Report.Turmas.Count > 0 Then
            For Each kvp As KeyValuePair(Of Integer, String) In sh.Report.Turmas
                ImprimeRelacaoTurma(kvp.Key, data.Formato, data.DiaCalculoIdade, data.NomeAbreviado)
            Next
        Else
            ImprimeRelacaoTurma(sh.Report.FK_Turma, data.Formato, data.DiaCalculoIdade, data.NomeAbreviado)
        End If

        ' Publishing runs once, after all pages are added, so several classes end up in one output
        ' named after the short report name.
        _pdf = PublishWithFileName(_send, data, NomeReduzidoRelatorio)
        SaveRGPDLog(_idsAlunosMatriculas)
    End Sub

    Private Sub ImprimeRelacaoTurma(pkTurma As Integer, tipo As InovarMais.Core.Shared.DownloadContentType, dia As Integer, nomeAbreviado As Boolean)
        Dim dto As DTOReport = New DTOReport()
        Dim ds_ As Impressao.EB058B = New Impressao.EB058B()
        Dim escola_ As GLOBAL_.EscolaService = New GLOBAL_.EscolaService()
        Dim serv As TurmaService = New TurmaService()
        Dim servNL As TurmaServiceNovoLayout = New TurmaServiceNovoLayout()
        Dim cicloEscola As String = ""
        Dim serv_prof As ProfessorService = New ProfessorService()
        Dim list_prof As List(Of DALDTOs.DTOProfessores) = serv_prof.DaListaProfessoresTurma(pkTurma)
        Dim listaAnos As Dictionary(Of NivelEnsino, Boolean) = servNL.VerificaAnoTurmaPelaTurma(pkTurma)

        ' The director's name is kept only if it equals the Nome of one of the class's teachers;
        ' otherwise the header shows an empty director.
        Dim dfe = servNL.DaDirectorTurma(pkTurma)

        Dim itemDir As IEnumerable(Of DALDTOs.DTOProfessores) = list_prof.Where(Function(x) x.Nome = dfe)

        If itemDir IsNot Nothing AndAlso itemDir.Count = 0 Then
            dfe = ""
        End If

        ' The first true flag wins, in the order 2nd cycle, 3rd cycle, CEF, UNECA, so a class
        ' flagged for both 2nd and 3rd shows "2º CICLO". With none true, Ciclo stays empty. The
        ' dictionary is indexed directly, so each key checked must exist.
        If True = listaAnos(NivelEnsino.SegundoCicloDoEnsinoBasico) Then
            cicloEscola = "2º CICLO"
        ElseIf True = listaAnos(NivelEnsino.TerceiroCicloDoEnsinoBasico) Then
            cicloEscola = "3º CICLO"
        ElseIf True = listaAnos(NivelEnsino.CursoEFACompleto) Then
            cicloEscola = "CEF"
        ElseIf True = listaAnos(NivelEnsino.ArteEspecializadadoCantoNivelIV) Then
            cicloEscola = "UNECA"
        End If

        Dim report As Relatorios.Alunos.EB058b = New Relatorios.Alunos.EB058b(New Relatorios.Alunos.EB058.Construtor() With {
                                          .IDRelatorio = NomeReduzidoRelatorio,
                                          .AnoLetivo = dto.MySession.AnoLectivo.Texto,
                                          .Ciclo = cicloEscola,
                                          .Turma = serv.DaNomeTurmaComAno(pkTurma, True),
                                          .Escola = escola_.DaNomeEscolaPelaTurma(pkTurma),
                                          .DiretorTurma = dfe,
                                          .TituloDocente = UtilService.GetDirectorDesignation(serv.GetFKAnoDaTurma(pkTurma)),
                                          .CursoEcoFinanciado = New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(pkTurma)
                                          })

        Using dt As DataTable = ds_.Listar(pkTurma, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.NumPautaTurmaProcesso, dia, nomeAbreviado)
            report.AddSource(dt)
            For Each drDado As DataRow In dt.Rows
                ' 0 is passed as the fallback for each id column; ids are read inside the Using
                ' block, before the table is disposed.
                _idsAlunosMatriculas.Add(New IdsAlunoMatricula(DataRows.Try(drDado, "FK_Aluno", 0), DataRows.Try(drDado, "FK_Matricula", 0)))
            Next
        End Using

        AddPage(report, tipo)
    End Sub

    Private Sub SaveRGPDLog(idsAlunosMatriculas As IEnumerable(Of IdsAlunoMatricula))
        ' Nothing is logged when no rows were printed. Pupil ids are tagged with birth date and
        ' enrolment ids with ASE and NEE.
        If idsAlunosMatriculas.HasItems Then
            Dim camposSensiveis As Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String)) = New Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String))
            camposSensiveis(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Alunos) = {"Data de nascimento"}.ToList
            camposSensiveis(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Matriculas) = {"ASE", "NEE"}.ToList
            InovarServices.RGPD_Helper.SaveRGPDLogAlunosMatriculas(idsAlunosMatriculas.ToList,
                                                    True, True, False, False, False, False,
                                                    _ip, "InovarAlunos", _vista, _entUtilizador, camposSensiveis)
        End If
    End Sub

End Class
