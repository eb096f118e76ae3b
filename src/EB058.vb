' Produces a class list report with one page per class and writes an RGPD log of the students
' whose birth dates were shown. Print checks that a class is selected, records the user entity,
' caller IP and view name, resets the student id list and opens the pre-print dialog. The dialog
' calls Imprime, which builds each page through ImprimeRelacaoTurma2Ciclo, publishes the pages and
' then saves the log. SaveRGPDLog reads the fields that Print set, so Imprime depends on Print
' having run first on the same instance.
Imports InovarDal
Imports InovarServices
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports Relatorios.Alunos
Imports InovarMais.Core.Shared
Imports MembershipRolesProfiles.RGPD

Public Class EB058
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Captured in Print and used only when the RGPD log is built.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Collects FK_Aluno values from every class table. Repeats across classes are removed only
    ''' when the log entities are built.
    ''' </summary>
    Private _idsAlunos As List(Of Integer)

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Unless the button is created from the reports area, the session's class selection is
    ''' auto-filled.
    ''' </summary>
    Sub New(Optional ByVal fromRelatorios As Boolean = False)
        Dim mysession = SessionHelper.GetFromSession()
        If Not fromRelatorios Then
            mysession.Report.TurmasAutoFill()
        End If
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB058")
        ButtonToolTip = "Relação de Turma (2º, 3º Ciclo e CEF)"
        SetActionToPrintClick(AddressOf Print)
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Ensino_Basico_2_Ciclo, NivelEnsino.Ensino_Basico_3_Ciclo,
                NivelEnsino.CEF_Vocacional, NivelEnsino.Din_Quinto, NivelEnsino.UNECA}
        End Get
    End Property


    ''' <summary>
    ''' Only Turma and Turmas are marked as needed.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)()
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                data(item) = False
            Next
            data(ReportDataNeeded.Turma) = True
            data(ReportDataNeeded.Turmas) = True
            Return data
        End Get
    End Property

    Private Sub Print()
        Dim mySession As SessionHelper = SessionHelper.GetFromSession()
        If mySession.Report.FK_Turma = 0 AndAlso mySession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = Web.UI.General.GetCallerIP(Me)
        _vista = String.Concat(NomeReduzidoRelatorio, " ", NomeExtensoRelatorio)
        _idsAlunos = New List(Of Integer)()
        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.DiaCalculoIdade, PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.NomeAlunoAbreviado)
    End Sub

    Private Sub Imprime(ByVal data As PrePrintDTO)
        Dim mySession As SessionHelper = SessionHelper.GetFromSession()
        ' A non-empty list of classes takes precedence, and FK_Turma is used only when that list
        ' is empty.
        If (mySession.Report.Turmas.Count > 0) Then
            For Each k In mySession.Report.Turmas
                ImprimeRelacaoTurma2Ciclo(k.Key, data.Formato, data.DiaCalculoIdade, data.NomeAbreviado)
            Next
        Else
            ImprimeRelacaoTurma2Ciclo(mySession.Report.FK_Turma, data.Formato, data.DiaCalculoIdade, data.NomeAbreviado)
        End If

        ' Publishes only after every class page is added, and then logs the collected students.
        _pdf = PublishWithFileName(_send, data, NomeReduzidoRelatorio)
        SaveRGPDLog(_idsAlunos)
    End Sub

    Private Sub ImprimeRelacaoTurma2Ciclo(pkTurma As Integer, tipo As DownloadContentType, dia As Integer, nomeAbreviado As Boolean)
        Dim myapp = ApplicationHelper.GetFromApplication()
        Dim mysession = SessionHelper.GetFromSession()
        Dim dados = New InovarServices.EnsinoBasico.Impressao.EB058
        Dim turmaService As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim escolaService As New GLOBAL_.EscolaService
        Dim professorService As New InovarServices.EnsinoBasico.ProfessorService
        Dim ts = New InovarServices.EnsinoBasico.TurmaService
        Dim nomeCiclo = ""
        Dim directorTurma As String = ""

        Dim teachers = professorService.DaListaProfessoresTurma(pkTurma)
        directorTurma = turmaService.DaDirectorTurma(pkTurma)

        ' The director's name is kept only when it exactly matches the name of one of the class's
        ' teachers; otherwise it is blank.
        Dim list = teachers.Where(Function(x) x.Nome = directorTurma)
        If list IsNot Nothing AndAlso list.Count = 0 Then
            directorTurma = ""
        End If

        Dim dicionarioNiveis As Dictionary(Of InovarServices.EnsinoBasico.NivelEnsino, Boolean) = turmaService.VerificaAnoTurmaPelaTurma(pkTurma)
        ' Checks the levels in a fixed order: 2nd cycle, then 3rd cycle, then CEF, then UNECA. The
        ' first flag that is set wins. A class flagged only as Din_Quinto gets an empty cycle
        ' name.
        Const checkBoxValue As Boolean = True
        If checkBoxValue = dicionarioNiveis.Item(NivelEnsino.Ensino_Basico_2_Ciclo) Then
            nomeCiclo = "2º CICLO"
        ElseIf checkBoxValue = dicionarioNiveis.Item(NivelEnsino.Ensino_Basico_3_Ciclo) Then
            nomeCiclo = "3º CICLO"
        ElseIf checkBoxValue = dicionarioNiveis.Item(NivelEnsino.CEF_Vocacional) Then
            nomeCiclo = "CEF"
        ElseIf checkBoxValue = dicionarioNiveis.Item(NivelEnsino.UNECA) Then
            nomeCiclo = "UNECA"
        End If

        Dim rpt = New Relatorios.Alunos.EB058(New Relatorios.Alunos.EB058.Construtor() With {
            .IDRelatorio = NomeReduzidoRelatorio,
            .Escola = escolaService.DaNomeEscolaPelaTurma(pkTurma),
            .AnoLetivo = mysession.AnoLectivo.Texto, .Ciclo = nomeCiclo,
            .Turma = ts.DaNomeTurmaComAno(pkTurma, True),
            .DiretorTurma = directorTurma,
            .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(ts.GetFKAnoDaTurma(pkTurma)),
            .CursoEcoFinanciado = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(pkTurma)
        })

        ' Lists the class using the configured class/process numbering, the age-calculation day
        ' and the abbreviated-name option. The table is disposed at the end of the Using block.
        Using ds As DataTable = dados.Listar(pkTurma, mysession.AnoLectivo.Inteiro, myapp.Config.NumPautaTurmaProcesso, dia, nomeAbreviado)
            rpt.AddSource(ds)
            ' Adds the distinct FK_Aluno values of this class to the RGPD id list.
            _idsAlunos.AddRange(ds.Distinct("FK_Aluno"))
        End Using
        MyBase.AddPage(rpt, tipo)

    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        ' No log is written when no students were listed. The ids are made distinct across
        ' classes, and "Data de nascimento" is recorded as the field that was shown.
        If idsAlunos.HasItems Then
            Dim vars = {"Data de nascimento"}.ToList()
            Dim log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct().ToList()), vars, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub
End Class
