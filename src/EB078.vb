' Produces a titled PDF listing of student process numbers and names, built from the table of
' filtered students held in the session. Print checks that the filter table has at least one of
' the two columns and then asks for a title. The title dialog calls Imprime, which deduplicates
' the rows by process number, sorts them, converts them into typed rows and publishes the result.
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Data
Imports Relatorios.Alunos.EB078

Public Class EB078
  Inherits ButtonTelerik
  Implements IAmReportButton

  Public Sub New()
    ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB078")
    ButtonToolTip = "Nome e processo dos alunos filtrados"
    SetActionToPrintClick(AddressOf Print)
  End Sub

  Private _pdf As Byte()
  Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    Get
      Return _pdf
    End Get
  End Property

  Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
    Get
      Return ButtonToolTip
    End Get
  End Property

  Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
    Get
      ' Unlike the short name in EB077, this returns the button text unchanged.
      Return ButtonText
    End Get
  End Property

  Private _send As Boolean = True
  Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    _send = send
    Print()
  End Sub

  Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
    Get
      Return {}
    End Get
  End Property

  ''' <summary>
  ''' No ReportDataNeeded entry is requested: all values are False.
  ''' </summary>
  Public ReadOnly Property NeededData As Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
    Get
      Dim dictionaryNeeded As New Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean)
      For Each neededDataItem As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
        dictionaryNeeded(neededDataItem) = False
      Next

      Return dictionaryNeeded
    End Get
  End Property

  Private Sub Print()
    Dim DT = SessionHelper.GetFromSession().Report.Reporting_Filtros
    ' The document is refused only when both columns are missing; one of the two is enough.
    If DT.Columns.Contains("Processo") = False AndAlso DT.Columns.Contains("Nome") = False Then
      MyMsg.W("Não é possivel gerar o documento, tem que selecionar pelo menos o n.º de processo ou o nome.")
      Exit Sub
    End If
    Dim EscolherEstado As New Escolher_Titulo() With {.Text = "Insira o título da listagem a gerar".ToUpper()}
    ' Imprime runs only when the dialog reports a chosen title, and receives that title.
    EscolherEstado.EscolheuTitulo = AddressOf Imprime
    EscolherEstado.ShowDialog()
  End Sub

  Private Sub Imprime(titulo As String)
    Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

    Dim dtFinal As New DataTable

    Dim app = ApplicationHelper.GetFromApplication()
    Dim ses = SessionHelper.GetFromSession

    dtFinal.Columns.Add("Processo", GetType(String))
    dtFinal.Columns.Add("Nome", GetType(String))
    dtFinal.AcceptChanges()

    Dim DT = SessionHelper.GetFromSession().Report.Reporting_Filtros
    ' This adds an empty Processo column to the session's filter table itself, so the
    ' deduplication below can read that column in every case.
    If DT.Columns.Contains("Processo") = False Then
      DT.Columns.Add("Processo")
      DT.AcceptChanges()
    End If
    For Each dr As DataRow In DT.Rows
      ' A row is imported only if no row already in dtFinal has the same Processo value, so
      ' duplicates keep their first occurrence; ImportRow copies only the Processo and Nome
      ' columns present in dtFinal.
      If dtFinal.Select("Processo = '" & DataRows.Try(dr, "Processo", 0) & "'").Length <= 0 Then
        dtFinal.ImportRow(dr)
      End If
    Next

    ' The sort field follows the same configuration flag that EB077 passes to its data query.
    Dim campoUsarOrdenar As String =
        If(app.Config.NumPautaTurmaProcesso = True,
           "Processo",
           "Nome")
    dtFinal = InovarServices.GLOBAL_.UtilService.SortDT(Of Integer)(dtFinal, campoUsarOrdenar, True)
    dtFinal.AcceptChanges()


    Dim report = New Relatorios.Alunos.EB078(New Relatorios.Alunos.EB078.Construtor() With {.IDRelatorio = "EB078", .Titulo = titulo, .AnoLetivo = ses.AnoLectivo.Texto})

    Dim forms = dtFinal.ToTypedList(Of Formula)
    report.SetToReport(forms)

    ' The output is always PDF regardless of configuration, and the published bytes are stored for
    ' the PDF property.
    _pdf = PublishWithFileName(report, _send, InovarMais.Core.[Shared].DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)
    dtFinal.Dispose()
    Cursor = Gizmox.WebGUI.Forms.Cursors.Default
  End Sub


End Class
