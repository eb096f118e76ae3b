' Prints a first-cycle class list report, one page per selected class, then publishes the result
' and records an RGPD access log. Print checks that at least one class is chosen. It captures the
' user entity, caller IP and view name, resets the student id list, and opens the pre-print
' dialog. The dialog calls back into Imprime with the chosen format and options. Imprime builds a
' page per class through ImprimeRelacaoTurma1Ciclo, which appends that class's student ids. It
' then publishes the document and passes the collected ids to SaveRGPDLog.
Imports ApplicationHelper
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Web.Extensions.UI
Imports SessionHelper
Imports Telerik.Reporting
Imports MembershipRolesProfiles.RGPD

Public Class EB009c
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis
    ''' <summary>
    ''' Defaults to True; Print(send) overwrites it before printing, and Imprime hands it to
    ''' PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Holds the bytes from the last Imprime publish and stays Nothing until a print has completed.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' This field, _ip and _vista are captured in Print before the dialog opens, because
    ''' SaveRGPDLog only runs later, from the Imprime callback.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    ''' <summary>
    ''' Recreated on every Print and appended per class, so a student in two classes appears twice
    ''' until SaveRGPDLog applies Distinct.
    ''' </summary>
    Private _idsAlunos As List(Of Integer)

    ''' <summary>
    ''' With fromRelatorios False the session's class list is auto-filled first; True leaves it
    ''' untouched.
    ''' </summary>
    Public Sub New(Optional fromRelatorios As Boolean = False)
        Dim MySession = SessionHelper.GetFromSession
        If Not fromRelatorios Then
            MySession.Report.TurmasAutoFill()
        End If

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB009c")
        ButtonToolTip = "Relação de turma, sem repetentes (1º Ciclo)"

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
            Return {NivelEnsino._1CICLO}
        End Get
    End Property
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Starts every enum value at False, then sets only Turma and Turmas to True.
            Dim toReturn As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                toReturn(item) = False
            Next
            toReturn(ReportDataNeeded.Turma) = True
            toReturn(ReportDataNeeded.Turmas) = True
            Return toReturn
        End Get
    End Property

    Private Sub Print()
        Dim MySession = SessionHelper.GetFromSession

        ' Warns only when there is neither a single class id nor a class list; either one is
        ' enough to continue.
        If MySession.Report.FK_Turma = 0 AndAlso MySession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Else
            _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
            _ip = General.GetCallerIP(Me)
            _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
            _idsAlunos = New List(Of Integer)()
            PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.PDF_DOC_Excel,
                                                        PrePrint.Opcao.NomeAlunoAbreviado,
                                                        PrePrint.Opcao.AgruparPorAnoEscolar)
        End If
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Dim MySession = SessionHelper.GetFromSession
        ' A non-empty Turmas list wins over FK_Turma, and each key is used as a class id; for
        ' example, keys 10 and 12 give two pages and FK_Turma is ignored.
        If MySession.Report.Turmas.Count > 0 Then
            For Each turma In MySession.Report.Turmas
                ImprimeRelacaoTurma1Ciclo(turma.Key, data.Formato, data.NomeAbreviado, data.AgruparPorAnoEscolar)
            Next
        Else
            ImprimeRelacaoTurma1Ciclo(MySession.Report.FK_Turma, data.Formato, data.NomeAbreviado, data.AgruparPorAnoEscolar)
        End If

        ' Publishing happens once, after every class page has been added.
        _pdf = PublishWithFileName(_send, data, NomeReduzidoRelatorio)
        SaveRGPDLog(_idsAlunos)
    End Sub

    Private Sub ImprimeRelacaoTurma1Ciclo(pkTurma As Integer, tipo As InovarMais.Core.Shared.DownloadContentType, nomeAbreviado As Boolean, agruparPorAno As Boolean)
        Dim MySession = SessionHelper.GetFromSession
        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim Service As New Impressao.EB009c()
        Dim TService As New TurmaServiceNovoLayout()
        Dim EService As New InovarServices.GLOBAL_.EscolaService
        Dim TurmaService As New TurmaService

        Dim report As New Relatorios.Alunos.EB009c(New Relatorios.Alunos.EB009.Construtor() With {
            .IDRelatorio = NomeReduzidoRelatorio,
            .AnoLetivo = MySession.AnoLectivo.Texto,
            .Turma = TurmaService.DaNomeTurmaComAno(pkTurma, True),
            .Escola = EService.DaNomeEscolaPelaTurma(pkTurma),
            .ProfessorTitular = TService.DaDirectorTurma(pkTurma)
        })

        Dim dt = Service.Listar(pkTurma, MySession.AnoLectivo.Inteiro, appHelper.Config.NumPautaTurmaProcesso, 31, nomeAbreviado, False)
        Dim SourceProcesso = dt.ToTypedList(Of Relatorios.Alunos.EB009.Formula)()

        ' Grouped output sorts by Ano first and then by the same secondary key as ungrouped
        ' output: Nome when NumPautaTurmaProcesso is set, otherwise NumMatricula.
        If agruparPorAno Then
            Dim byAnoEscolar = SourceProcesso.OrderBy(Function(x) x.Ano)
            If appHelper.Config.NumPautaTurmaProcesso Then
                byAnoEscolar = byAnoEscolar.ThenBy(Function(x) x.Nome)
            Else
                byAnoEscolar = byAnoEscolar.ThenBy(Function(x) x.NumMatricula)
            End If
            report.AddSource(byAnoEscolar)
        Else
            If appHelper.Config.NumPautaTurmaProcesso Then
                report.AddSource(SourceProcesso.OrderBy(Function(x) x.Nome))
            Else
                report.AddSource(SourceProcesso.OrderBy(Function(x) x.NumMatricula))
            End If
        End If

        AddPage(report, tipo, False)
        ' Takes the distinct FK_Aluno values of this class's rows; duplicates across classes are
        ' removed later in SaveRGPDLog.
        _idsAlunos.AddRange(dt.Distinct("FK_Aluno"))
    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Int32))
        ' Nothing is logged when no students were found, which avoids an empty log entry.
        If idsAlunos.HasItems Then
            Dim camposAcedidos As New List(Of String)() From {"Data de nascimento"}
            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct().ToList()), camposAcedidos, _entUtilizador))
        End If
    End Sub
End Class
