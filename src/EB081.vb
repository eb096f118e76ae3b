' Builds the student exit authorisation report for one class or for several selected classes, and
' logs access to student photos. Print checks that a class or a class list is selected and then
' opens the format dialog. Imprime records the output format, the data protection context and the
' sort order in fields, and then starts an asynchronous task. That task calls GenerateReport once
' per class; each call adds a page and appends student ids to _idsAlunos. DoFinalWork then
' publishes the accumulated pages and writes the access log, so these fields carry the state
' shared between the two steps.
Imports System.ComponentModel
Imports Relatorios.Common
Imports InovarServices.EnsinoBasico
Imports Relatorios.Alunos.EB081
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports Telerik.Reporting

Public Class EB081
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Holds the class key and the class dictionary for the task; it inherits DTOReport, which
    ''' supplies the MySession and MyApp values used when filling each Formula.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

        Private _Turmas As Dictionary(Of Integer, String)

        Public Property PK_Turma As Integer

        Public ReadOnly Property Turmas As Dictionary(Of Integer, String)
            Get
                Return _Turmas
            End Get
        End Property

        Public Sub New(pkTurma As Integer, turmas As Dictionary(Of Integer, String))
            _Turmas = turmas
            Me.PK_Turma = pkTurma
        End Sub
    End Class

    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB081")
        Me.ButtonToolTip = "Autorização de Saída"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region " IAmReportButton "

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so no teaching level is declared for this button.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim retVal As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                retVal(value) = False
            Next
            retVal(ReportDataNeeded.Turma) = True
            ' Requests both the single class and the class list, matching the check in Print.
            retVal(ReportDataNeeded.Turmas) = True
            Return retVal
        End Get
    End Property

#End Region

#Region " IHaveDadosSensiveis "

    ''' <summary>
    ''' These fields hold the data protection log context: the user entity, caller IP, view label
    ''' and the ids collected while printing.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String, _vista As String
    Private _idsAlunos As List(Of Integer)

    Private _erro As String
    Private _lpdf As List(Of IO.Stream)

    Private _tipo As DownloadContentType, _extensao As String
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Copied from configuration in Imprime and passed as the sort flag to GetMapaEB081.
    ''' </summary>
    Dim _OrdemAlfabetica As Boolean = False

#End Region

    Private Sub Print()
        Dim MySession = SessionHelper.GetFromSession
        ' Printing goes ahead if either a single class or a class list is set.
        If MySession.Report.FK_Turma = 0 AndAlso MySession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.PDF_DOC)
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        _tipo = data.Formato : _extensao = data.Extensao

        Dim MySession = SessionHelper.GetFromSession
        ' Copies the class key and class list from the session before the task starts.
        Dim MYD As New MyData(MySession.Report.FK_Turma, MySession.Report.Turmas)

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador
        _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        ' The view label combines the short and long report names, e.g. "EB081 Autorização de
        ' Saída" when the short name is the plain button text.
        _vista = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio
        ' A fresh list per request, so ids from an earlier print are not logged again.
        _idsAlunos = New List(Of Integer)

        _OrdemAlfabetica = ApplicationHelper.GetFromApplication.Config.OrdenarPautaAlfabeticamente

        Dim t As New ASyncTask(300)
        t.Run(Sub() StartPrintTask(MYD), AddressOf DoFinalWork)
    End Sub

    Private Sub StartPrintTask(param As MyData)
        _erro = ""

        ' When the list is empty only the single class is printed. Otherwise PK_Turma is
        ' overwritten for each key, so for Turmas {5, 8} pages for class 5 and then class 8 are
        ' generated, and the session's own FK_Turma is ignored.
        If param.Turmas.Count = 0 Then
            GenerateReport(param)
        Else
            For Each turma In param.Turmas
                param.PK_Turma = turma.Key

                GenerateReport(param)
            Next
        End If
    End Sub

    Private Sub DoFinalWork()
        ' If the popup is shown for a non-empty error, nothing is published and nothing is logged.
        If UtilsNewLayout.ShowStackTracePopUp(_erro) Then Exit Sub

        ' Called with no report, after every class has gone through AddPage, with the format
        ' captured in Imprime.
        _pdf = PublishWithFileName(_send, _tipo, _extensao, NomeReduzidoRelatorio, False)

        SaveRGPDLog(_idsAlunos)
    End Sub

    Private Sub GenerateReport(param As MyData)
        Using DTAlunos = (New ImpressoesService()).GetMapaEB081(param.PK_Turma, _OrdemAlfabetica)
            ' A class with no rows adds no page and no ids, and the loop moves on to the next
            ' class.
            If Not DTAlunos.HasRows Then Exit Sub

            Dim TurmasService = New TurmaService()
            Dim AnoTurma = TurmasService.DaNomeAnoTurma(param.PK_Turma)
            Dim DesignacaoTurma = TurmasService.DaDesignacaoTurma(param.PK_Turma)

            Dim IDsAlunos As New List(Of Integer)

            ' Each row holds two students. The first column of each prefix feeds slot 1 and the
            ' last column feeds slot 2; with only one such column, both slots read the same value.
            ' First and Last throw if a prefix has no column at all.
            Dim MapAutorizaProgramaEfr1 As IEnumerable(Of String) = (From c In DTAlunos.Columns.Cast(Of DataColumn)() Where c.ColumnName.StartsWith("Fk_Aluno_") Select c.ColumnName)
            Dim MapAutorizarSair1 As IEnumerable(Of String) = (From c In DTAlunos.Columns.Cast(Of DataColumn)() Where c.ColumnName.StartsWith("Autorizacao_") Select c.ColumnName)
            Dim MapFotosAluno1 As IEnumerable(Of String) = (From c In DTAlunos.Columns.Cast(Of DataColumn)() Where c.ColumnName.StartsWith("Foto_") Select c.ColumnName)
            Dim MapNomesAluno1 As IEnumerable(Of String) = (From c In DTAlunos.Columns.Cast(Of DataColumn)() Where c.ColumnName.StartsWith("NomeAluno_") Select c.ColumnName)
            Dim MapNumerosProcessoAluno1 As IEnumerable(Of String) = (From c In DTAlunos.Columns.Cast(Of DataColumn)() Where c.ColumnName.StartsWith("NumProc_") Select c.ColumnName)
            Dim MapTurmasAluno1 As IEnumerable(Of String) = (From c In DTAlunos.Columns.Cast(Of DataColumn)() Where c.ColumnName.StartsWith("Turma_") Select c.ColumnName)

            Dim Relatorio1 As New Global.Relatorios.Alunos.EB081.Relatorio()

            For Each i As DataRow In DTAlunos.Rows
                ' The date printed is the current time in long form, shared by both students on
                ' the card.
                Dim Formula1 As New Formula() With {
                    .Ano = AnoTurma,
                    .AnoLetivo = param.MySession.AnoLectivo.Texto,
                    .Data = Utils.ConstroiDataExtenso(Now, False),
                    .Escola = param.MyApp.Escola.NomeImpressao,
                    .Localidade = param.MyApp.Escola.LocalidadeImpressao,
                    .Turma = DesignacaoTurma
                    }

                For y As Integer = 1 To 2
                    ' A missing id is added as 0 rather than skipped; duplicates are removed only
                    ' when the log is built.
                    If y = 1 Then IDsAlunos.Add(DataRows.Try(Of Integer)(i, MapAutorizaProgramaEfr1.First, 0))
                    If y = 1 Then IDsAlunos.Add(DataRows.Try(Of Integer)(i, MapAutorizaProgramaEfr1.Last, 0))

                    If y = 1 Then Formula1.Autorizacao1 = DataRows.Try(Of String)(i, MapAutorizarSair1.First, "")
                    If y = 1 Then Formula1.Autorizacao2 = DataRows.Try(Of String)(i, MapAutorizarSair1.Last, "")

                    If y = 1 Then Formula1.Foto1 = DataRows.Try(Of Byte())(i, MapFotosAluno1.First, Nothing).ToImage
                    If y = 1 Then Formula1.Foto2 = DataRows.Try(Of Byte())(i, MapFotosAluno1.Last, Nothing).ToImage

                    If y = 1 Then Formula1.NomeAluno1 = DataRows.Try(Of String)(i, MapNomesAluno1.First, "")
                    If y = 1 Then Formula1.NomeAluno2 = DataRows.Try(Of String)(i, MapNomesAluno1.Last, "")

                    If y = 1 Then Formula1.Num_Processo1 = DataRows.Try(Of String)(i, MapNumerosProcessoAluno1.First, "")
                    If y = 1 Then Formula1.Num_Processo2 = DataRows.Try(Of String)(i, MapNumerosProcessoAluno1.Last, "")

                    If y = 1 Then Formula1.Turma1 = DataRows.Try(Of String)(i, MapTurmasAluno1.First, "")
                    If y = 1 Then Formula1.Turma2 = DataRows.Try(Of String)(i, MapTurmasAluno1.Last, "")
                Next

                Relatorio1.AddSource(Formula1)
            Next

            ' Called once after all rows are added, before the page is handed to AddPage.
            Relatorio1.SetToReport()

            ' Ids are appended to the shared list only after the class's report has been built.
            _idsAlunos.AddRange(IDsAlunos)

            AddPage(Relatorio1, _tipo, False)
        End Using
    End Sub

    Private Sub SaveRGPDLog(ByVal idsAlunos As IEnumerable(Of Integer))
        ' Writes no log entry when no ids were collected. The log records distinct entities and
        ' names student photos as the data category accessed.
        If InovarServices.Extensions.HasItems(idsAlunos) Then
            Dim vars = {"Foto do aluno"}.ToList

            RGPD_Helper.SaveRGPDLog(
                RGPD_Helper.BuildLog(
                    _ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList), vars, _entUtilizador))
        End If
    End Sub

End Class
