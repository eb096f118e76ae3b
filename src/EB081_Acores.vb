' Builds the exit-authorisation report for one or more school classes, two students to each data
' row. Clicking the button runs Print, which checks the session for a class and opens the
' pre-print popup; the popup calls Imprime with the chosen format. Imprime starts an async task
' running StartPrintTask, which calls GenerateReport once per class, and DoFinalWork then
' publishes the pages. The fields _tipo, _extensao, _erro and _send carry state between these
' steps, so each must be set before the step that reads it.
Imports System.IO
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

Public Class EB081_Acores
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True; Print(send) overwrites it, and DoFinalWork passes it to
    ''' PublishWithFileName.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Set only by DoFinalWork, so it stays Nothing until a run finishes without a reported error.
    ''' </summary>
    Dim _pdf As Byte()
    ''' <summary>
    ''' Cleared at the start of each task and filled with stack-trace text on an exception;
    ''' DoFinalWork reads it to decide whether to publish.
    ''' </summary>
    Dim _erro As String
    Dim _lpdf As List(Of Stream)
    ''' <summary>
    ''' Copied from the popup in Imprime; GenerateReport uses it for AddPage and DoFinalWork for
    ''' publishing, so both must run after Imprime.
    ''' </summary>
    Dim _tipo As InovarMais.Core.Shared.DownloadContentType
    Dim _extensao As String
    ''' <summary>
    ''' Parameter object handed to the async task. PK_Turma is writable because StartPrintTask
    ''' reuses one instance and rewrites the key for each class in the list.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport
        Public Property PK_Turma() As Integer
        Public ReadOnly Property Turmas() As Dictionary(Of Integer, String)
        Public Sub New(pkTurma As Integer, turmas As Dictionary(Of Integer, String))
            Me.Turmas = turmas
            Me.PK_Turma = pkTurma
        End Sub

    End Class

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB081a")
        ButtonToolTip = "Autorização de Saída"
        SetActionToPrintClick(AddressOf Print)

    End Sub
    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Lets callers choose the send flag and then run the same flow as a button click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As Global.InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New Global.InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get

    End Property

    ''' <summary>
    ''' Every enum value is first set to False so the dictionary has a key for each one; only Turma
    ''' and Turmas are then switched on.
    ''' </summary>
    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each a In [Enum].GetValues(GetType(ReportDataNeeded))
                res.Item(a) = False
            Next
            res.Item(ReportDataNeeded.Turma) = True
            res.Item(ReportDataNeeded.Turmas) = True
            Return res
        End Get
    End Property

    Private Sub Print()
        Dim mySession = SessionHelper.GetFromSession

        ' Needs either a non-zero class key or a non-empty class list; if both are set,
        ' StartPrintTask uses the list and ignores FK_Turma.
        If mySession.Report.FK_Turma = 0 AndAlso mySession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' The popup calls Imprime later with the user's choices, so nothing more happens here.
        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.PDF_DOC)
        Return


    End Sub


    Private Sub Imprime(data As PrePrintDTO)
        'here we get a dto (data) with the info from the popup
        _tipo = data.Formato
        _extensao = data.Extensao

        Dim mySession = SessionHelper.GetFromSession
        ' The session values are copied into MyData here because StartPrintTask may run outside
        ' the request context.
        Dim param = New MyData(mySession.Report.FK_Turma, mySession.Report.Turmas)
        ' StartPrintTask runs with param, and DoFinalWork is registered as the callback for when
        ' the task is marked finished.
        StartAsyncTask(AddressOf StartPrintTask,
                       param,
                       AddressOf DoFinalWork,
                       300, "", Nothing)
    End Sub

    Private Sub StartPrintTask(param As MyData)
        'Podemos estar dentro de um contexto assincrono
        _erro = ""
        Try
            ' An empty list prints the single FK_Turma class. Otherwise each dictionary key is
            ' printed in turn; for example, with Turmas {12:"A", 15:"B"}, GenerateReport runs for
            ' 12 and then 15.
            If param.Turmas.Count = 0 Then
                GenerateReport(param)
            Else
                For Each turma In param.Turmas
                    param.PK_Turma = turma.Key
                    GenerateReport(param)
                Next
            End If

        Catch ex As Exception
            ' An exception stops the remaining classes and stores the trace text for DoFinalWork.
            _erro = UtilsNewLayout.BuilStackTraceString(ex)
        Finally
            ' The task is marked finished even after an exception, so DoFinalWork still runs.
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    Private Sub DoFinalWork()
        ' When this returns True for the stored error, nothing is published and _pdf keeps its
        ' earlier value.
        If UtilsNewLayout.ShowStackTracePopUp(_erro) Then Return

        ' Publishes the pages that AddPage collected across every GenerateReport call of this run.
        _pdf = PublishWithFileName(_send, _tipo, _extensao, NomeReduzidoRelatorio, False)
    End Sub

    Private Sub GenerateReport(param As MyData)
        ' Reads the class's data from the start of the first period to the end of the third. Using
        ' disposes the dataset when the method exits, including the early return.
        Using ds = New Global.InovarServices.EnsinoBasico.ImpressoesService().GetMapaEB081_Acores(param.PK_Turma, param.MySession.ConfigTurmaGlobal.Inicio1P(param.PK_Turma), param.MySession.ConfigTurmaGlobal.Fim3P(param.PK_Turma))
            ' A class with no rows adds no page and is skipped without a message.
            If Not UiExtensions.HasRows(ds) Then
                Return
            End If
            Dim turmaService As New Global.InovarServices.EnsinoBasico.TurmaService()
            Dim NomeTurma = turmaService.DaNomeAnoTurma(param.PK_Turma)
            Dim Turma = turmaService.DaDesignacaoTurma(param.PK_Turma)
            Dim relatorio As New Relatorios.Alunos.EB081_Acores.Relatorio()
            ' Each query collects the column names that start with one prefix. The queries are
            ' deferred, so they are re-evaluated on every First and Last call below. Each row
            ' holds two students, taken from the first and last matching columns. With one
            ' matching column both students get the same value; with none, First throws, and
            ' StartPrintTask catches the exception.
            Dim fields = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("Autorizacao_") Select col.ColumnName)
            Dim fieldsFoto = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("Foto_") Select col.ColumnName)
            Dim fieldsNome = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("NomeAluno_") Select col.ColumnName)
            Dim fieldsNum = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("NumProc_") Select col.ColumnName)
            Dim fieldsNumTurma = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("Turma_") Select col.ColumnName)
            Dim fieldsSegunda = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("SegundaEntrada_") Select col.ColumnName)
            Dim fieldsTerca = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("TercaEntrada_") Select col.ColumnName)
            Dim fieldsQuarta = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("QuartaEntrada_") Select col.ColumnName)
            Dim fieldsQuinta = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("QuintaEntrada_") Select col.ColumnName)
            Dim fieldsSexta = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("SextaEntrada_") Select col.ColumnName)
            Dim fieldsSegundaSaida = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("SegundaSaida_") Select col.ColumnName)
            Dim fieldsTercaSaida = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("TercaSaida_") Select col.ColumnName)
            Dim fieldsQuartaSaida = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("QuartaSaida_") Select col.ColumnName)
            Dim fieldsQuintaSaida = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("QuintaSaida_") Select col.ColumnName)
            Dim fieldsSextaSaida = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("SextaSaida_") Select col.ColumnName)
            Dim fieldsSextaAse = (From col As DataColumn In ds.Columns Where col.ColumnName.StartsWith("SextaAse_") Select col.ColumnName)

            ' One Formula is built per data row, which is one pair of students.
            For Each ln As DataRow In ds.Rows
                Dim formulario As New Relatorios.Alunos.EB081_Acores.Formula() With {
                        .Ano = NomeTurma,
                        .AnoLetivo = param.MySession.AnoLectivo.Texto,
                        .Data = Utils.ConstroiDataExtenso(Now, False),
                        .Escola = param.MyApp.Escola.NomeImpressao,
                        .Localidade = param.MyApp.Escola.LocalidadeImpressao,
                        .Turma = Turma
                    }


                ' Every assignment below is guarded by i = 1, so the fields are set on the first
                ' pass and the second pass changes nothing.
                For i As Integer = 1 To 2

                    If i = 1 Then formulario.Autorizacao1 = ln.Try(fields.First, "")
                    If i = 1 Then formulario.Autorizacao2 = ln.Try(fields.Last, "")

                    ' Photos are read as byte arrays with Nothing as the fallback and then
                    ' converted by the ToImage extension.
                    If i = 1 Then formulario.Foto1 = ln.Try(fieldsFoto.First, CType(Nothing, Byte())).ToImage()
                    If i = 1 Then formulario.Foto2 = ln.Try(fieldsFoto.Last, CType(Nothing, Byte())).ToImage()

                    If i = 1 Then formulario.NomeAluno1 = ln.Try(fieldsNome.First, "")
                    If i = 1 Then formulario.NomeAluno2 = ln.Try(fieldsNome.Last, "")

                    If i = 1 Then formulario.Num_Processo1 = ln.Try(fieldsNum.First, "")
                    If i = 1 Then formulario.Num_Processo2 = ln.Try(fieldsNum.Last, "")

                    If i = 1 Then formulario.Turma1 = ln.Try(fieldsNumTurma.First, "")
                    If i = 1 Then formulario.Turma2 = ln.Try(fieldsNumTurma.Last, "")

                    If i = 1 Then formulario.SegundaEntrada_1 = ln.Try(fieldsSegunda.First, "")
                    If i = 1 Then formulario.SegundaEntrada_2 = ln.Try(fieldsSegunda.Last, "")

                    If i = 1 Then formulario.TercaEntrada_1 = ln.Try(fieldsTerca.First, "")
                    If i = 1 Then formulario.TercaEntrada_2 = ln.Try(fieldsTerca.Last, "")

                    If i = 1 Then formulario.QuartaEntrada_1 = ln.Try(fieldsQuarta.First, "")
                    If i = 1 Then formulario.QuartaEntrada_2 = ln.Try(fieldsQuarta.Last, "")

                    If i = 1 Then formulario.QuintaEntrada_1 = ln.Try(fieldsQuinta.First, "")
                    If i = 1 Then formulario.QuintaEntrada_2 = ln.Try(fieldsQuinta.Last, "")

                    If i = 1 Then formulario.SextaEntrada_1 = ln.Try(fieldsSexta.First, "")
                    If i = 1 Then formulario.SextaEntrada_2 = ln.Try(fieldsSexta.Last, "")

                    If i = 1 Then formulario.SegundaSaida_1 = ln.Try(fieldsSegundaSaida.First, "")
                    If i = 1 Then formulario.SegundaSaida_2 = ln.Try(fieldsSegundaSaida.Last, "")

                    If i = 1 Then formulario.TercaSaida_1 = ln.Try(fieldsTercaSaida.First, "")
                    If i = 1 Then formulario.TercaSaida_2 = ln.Try(fieldsTercaSaida.Last, "")

                    If i = 1 Then formulario.QuartaSaida_1 = ln.Try(fieldsQuartaSaida.First, "")
                    If i = 1 Then formulario.QuartaSaida_2 = ln.Try(fieldsQuartaSaida.Last, "")

                    If i = 1 Then formulario.QuintaSaida_1 = ln.Try(fieldsQuintaSaida.First, "")
                    If i = 1 Then formulario.QuintaSaida_2 = ln.Try(fieldsQuintaSaida.Last, "")

                    If i = 1 Then formulario.SextaSaida_1 = ln.Try(fieldsSextaSaida.First, "")
                    If i = 1 Then formulario.SextaSaida_2 = ln.Try(fieldsSextaSaida.Last, "")

                    If i = 1 Then formulario.Ase1 = ln.Try(fieldsSextaAse.First, "")
                    If i = 1 Then formulario.Ase2 = ln.Try(fieldsSextaAse.Last, "")

                Next

                ' Each row's Formula is added as its own source before the whole dataset is added
                ' below.
                relatorio.AddSource(formulario)
            Next
            relatorio.AddSource(ds)
            ' SetToReport comes after all sources are added, and AddPage appends this class's
            ' pages in the chosen format for DoFinalWork to publish.
            relatorio.SetToReport()
            AddPage(relatorio, _tipo, False)
        End Using
    End Sub


End Class
