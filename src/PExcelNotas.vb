' Exports the professional-course grades for a chosen date range as an Excel workbook from a
' report button. Print records the delivery mode and opens a date-range dialog whose callback,
' XPTO, stores the dates and starts an asynchronous task. GeraMapa loads the grades into a
' DataTable on that task and keeps any exception text. MostrarExcel then runs and shows the error,
' warns when there are no rows, or delivers the workbook. The fields carry the dates, the table
' and the error text from one step to the next.
Imports InovarDestaques
Imports InovarServices.EnsinoBasico
Imports InovarServices.Profissional
Imports InovarDal.DAL
Imports InovarProfissionalDAL.DAL
Imports ICSharpCode.SharpZipLib.Zip.Compression
Imports Gizmox.WebGUI.Forms
Imports EnsinoBasico.Msg

Public Class PExcelNotas
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    ''' <summary>
    ''' True sends the workbook to the browser as a download; False publishes it on the bus instead.
    ''' Each call to Print replaces it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' XPTO sets these dates from the dialog, and GeraMapa reads them.
    ''' </summary>
    Private _DataInicio As Date = Nothing
    Private _DataFim As Date = Nothing

    Private _DTNotas As New DataTable
    ''' <summary>
    ''' Carries the exception text from GeraMapa to MostrarExcel; an empty value means the load
    ''' succeeded.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "PExN"
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Exportação de notas para Excel"
        SetActionToPrintClick(AddressOf Print)

    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send

        ' params
        Dim SE As SessionHelper = SessionHelper.GetFromSession()

        ' The dialog is limited to one school year. When AnoLectivoInteiro is N, dates run from 1
        ' September N to 31 August N+1. The + is evaluated before &, so the year is added before
        ' it is joined to the string.
        Dim f As Form = New JEscolherIntervaloDatasProfissional() With {
            .Data_Minima = CDateMinha("01-09-" & SE.AnoLectivoProfissional.AnoLectivoInteiro),
            .Data_Maxima = CDateMinha("31-08-" & SE.AnoLectivoProfissional.AnoLectivoInteiro + 1),
            .MostraOpcaoWord = False,
            .PodeImprimir = AddressOf XPTO
        }
        ' Presets today's date before the dialog is shown.
        TryCast(f, JEscolherIntervaloDatasProfissional).PopulateForm(Date.Now.Date, False, False, False)

        f.ShowDialog()

    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ht As New Dictionary(Of ReportDataNeeded, Boolean)

            ' Sets every ReportDataNeeded value to False, so this report asks for no extra
            ' selection.
            For Each x In [Enum].GetValues(GetType(ReportDataNeeded))
                ht.Item(x) = False
            Next
            ht.Item(ReportDataNeeded.Turma) = False
            ht.Item(ReportDataNeeded.Turmas) = False
            Return ht
        End Get
    End Property


    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.PROFISSIONAL}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' This overload always uses download delivery.
    ''' </summary>
    Public Sub Print()
        Me.Print(True)
    End Sub

    Private Sub XPTO(DataDe As Date, DataAte As Date, ImpWord As Boolean, MostraDataImpressao As Boolean, AlunosPorNumeroProcesso As Boolean, TodasDisciplinasDoCurso As Boolean)
        _DataInicio = DataDe.Date
        _DataFim = DataAte.Date
        ' Runs GeraMapa as the background work, then MostrarExcel once it is marked finished.
        Me.StartAsyncTask(AddressOf GeraMapa, AddressOf MostrarExcel, 300)
    End Sub


    Private Sub GeraMapa()
        _ErroBarraProgresso = ""
        _DTNotas.Clear()
        Try
            _DTNotas = New PExcelNota().getNotasParaExcel(_DataInicio, _DataFim)

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString()
        Finally
            ' Runs even when the load fails, so MostrarExcel still gets to report the error.
            Me.SetAsyncTaskAsFinished()
        End Try

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MostrarExcel()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Return
        End If
        ' An empty result gives a warning and produces no file.
        If _DTNotas.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem notas para o intervalo de datas indicado")
            Return
        End If

        If _send Then
            Me.SendFile(_DTNotas.ExportToNewXLSXByteArrayExcel(), "NotasProfissional.xlsx", InovarMais.Core.Shared.DownloadContentType.EXCEL)
            Return
        End If

        ' With _send False, the same xlsx bytes go out in an ImprimeRelatorio message tagged with
        ' this session.
        Bus.Publish(New ImprimeRelatorio(Me.SessionId, _DTNotas.ExportToNewXLSXByteArrayExcel(), "NotasProfissional", ".xlsx", InovarMais.Core.Shared.DownloadContentType.EXCEL))
    End Sub

End Class
