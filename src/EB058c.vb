' Builds a per-class list of pupils for the selected class or classes and logs, for RGPD, which
' pupils' birth dates were shown. The parameterless Print checks the selection, captures the user
' entity, caller IP and view label, resets the pupil id list and opens the pre-print dialog with
' Imprime as its callback. Imprime adds one page per class through ImprimeRelacaoTurma2Ciclo,
' publishes them together, then builds and saves a single log entry. That entry covers the
' distinct pupils gathered from the printed rows.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Web.Extensions
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles.RGPD
Imports Relatorios.Alunos

Public Class EB058c
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    Private _send As Boolean = True
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Pupil ids gathered from every printed class; recreated in Print(), so Imprime relies on
    ''' Print() having run first.
    ''' </summary>
    Private _idsAlunos As List(Of Integer)

    ''' <summary>
    ''' Unless the button is created with fromRelatorios set to True, the session's class selection
    ''' is auto-filled before anything else.
    ''' </summary>
    Public Sub New(Optional fromRelatorios As Boolean = False)
        With SessionHelper.GetFromSession
            If Not fromRelatorios Then .Report.TurmasAutoFill()
        End With

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB058c")
        ButtonToolTip = "Relação de Turma s/ Repetente (2º, 3º Ciclo e CEF)"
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
            NivelEnsino.PercursosCurricularesAlternativos,
            NivelEnsino.ArteEspecializadadoCantoNivelIV
            }
        End Get
    End Property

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
        ' Either a non-zero FK_Turma or a multi-selection is required; with both empty it warns
        ' and returns without touching the RGPD fields.
        If sh.Report.FK_Turma = 0 AndAlso sh.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Else
            _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
            _ip = UI.General.GetCallerIP(Me)
            _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"
            _idsAlunos = New List(Of Integer)
            PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.DiaCalculoIdade, PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.NomeAlunoAbreviado)
        End If
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Dim sh = SessionHelper.GetFromSession
        ' Selected classes take precedence over FK_Turma: keys 7 and 9 yield two pages, and
        ' FK_Turma is printed only when Turmas is empty.
        If sh.Report.Turmas.Count > 0 Then
            For Each kvp As KeyValuePair(Of Integer, String) In sh.Report.Turmas
                ImprimeRelacaoTurma2Ciclo(kvp.Key, data.Formato, data.DiaCalculoIdade, data.NomeAbreviado)
            Next
        Else
            ImprimeRelacaoTurma2Ciclo(sh.Report.FK_Turma, data.Formato, data.DiaCalculoIdade, data.NomeAbreviado)
        End If
        ' One publish after the loop, so all classes land in a single output named after the short
        ' report name.
        _pdf = PublishWithFileName(_send, data, NomeReduzidoRelatorio)
        SaveRGPDLog(_idsAlunos)
    End Sub

    Private Sub ImprimeRelacaoTurma2Ciclo(pkTurma As Integer, tipo As InovarMais.Core.Shared.DownloadContentType, dia As Integer, nomeAbreviado As Boolean)
        Dim ap = ApplicationHelper.GetFromApplication
        Dim sh = SessionHelper.GetFromSession
        Dim ds_ As Impressao.EB058C = New Impressao.EB058C()
        Dim servNL As TurmaServiceNovoLayout = New TurmaServiceNovoLayout()
        Dim escola_ As GLOBAL_.EscolaService = New GLOBAL_.EscolaService()
        Dim serv_prof As ProfessorService = New ProfessorService()
        Dim serv As TurmaService = New TurmaService()
        Dim cicloEscola As String = ""
        Dim list_prof As List(Of DALDTOs.DTOProfessores) = serv_prof.DaListaProfessoresTurma(pkTurma)
        ' The director's name survives only if it matches a teacher Nome in the class's list;
        ' otherwise it is blanked.
        Dim dfg = servNL.DaDirectorTurma(pkTurma)
        Dim itemDir As IEnumerable(Of DALDTOs.DTOProfessores) = list_prof.Where(Function(x) x.Nome = dfg)

        If itemDir IsNot Nothing AndAlso itemDir.Count = 0 Then
            dfg = ""
        End If

        Dim listaAnos As Dictionary(Of NivelEnsino, Boolean) = servNL.VerificaAnoTurmaPelaTurma(pkTurma)

        ' Precedence is 2nd cycle, 3rd cycle, CEF, UNECA; the first true flag sets Ciclo, and with
        ' none true it stays empty. Each key checked must exist in the dictionary.
        If True = listaAnos(NivelEnsino.SegundoCicloDoEnsinoBasico) Then
            cicloEscola = "2º CICLO"
        ElseIf True = listaAnos(NivelEnsino.TerceiroCicloDoEnsinoBasico) Then
            cicloEscola = "3º CICLO"
        ElseIf True = listaAnos(NivelEnsino.CursoEFACompleto) Then
            cicloEscola = "CEF"
        ElseIf True = listaAnos(NivelEnsino.ArteEspecializadadoCantoNivelIV) Then
            cicloEscola = "UNECA"
        End If

        Dim report As Relatorios.Alunos.EB058c = New Relatorios.Alunos.EB058c(New Relatorios.Alunos.EB058.Construtor() With {
                                          .IDRelatorio = NomeReduzidoRelatorio,
                                          .Escola = escola_.DaNomeEscolaPelaTurma(pkTurma),
                                          .AnoLetivo = sh.AnoLectivo.Texto,
                                          .Turma = serv.DaNomeTurmaComAno(pkTurma, True),
                                          .TituloDocente = UtilService.GetDirectorDesignation(serv.GetFKAnoDaTurma(pkTurma)),
                                          .Ciclo = cicloEscola,
                                          .DiretorTurma = dfg,
                                          .CursoEcoFinanciado = New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(pkTurma)
                                          })
        ' School year and the class-book numbering setting come from the session and application
        ' helpers; the chosen age day and short-name option come from the dialog.
        Using dt As DataTable = ds_.Listar(pkTurma, sh.AnoLectivo.Inteiro, ap.Config.NumPautaTurmaProcesso, dia, nomeAbreviado)
            report.AddSource(dt)
            ' Ids are de-duplicated per table, but a pupil in two selected classes still appears
            ' twice here.
            _idsAlunos.AddRange(DataTables.Distinct(dt, "FK_Aluno"))
        End Using
        AddPage(report, tipo)
    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        ' Nothing is logged when no pupil was printed. The second Distinct collapses those
        ' cross-class repeats, so ids [3, 5, 3] produce entities for 3 and 5.
        If idsAlunos.HasItems Then
            Dim camposSensiveis As List(Of String) = {"Data de nascimento"}.ToList
            Dim log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList), camposSensiveis, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub

End Class
