' Builds an Excel workbook from the blocks held in the session report and either downloads it as
' Blocos.xlsx or publishes it on the bus. Each block becomes one row with its name, day, hour and
' one cell per turma and school pair. The public Print(send) sets a flag that the private Print
' reads. The bytes produced stay in _pdf for the PDF property.
Imports i9.ExcelManager
Imports i9.ExcelManager.PrettyXLSX

Public Class EXBlocos : Inherits ButtonTelerik : Implements IAmReportButton

    ''' <summary>
    ''' Read by the private Print to choose between the download and the bus message; it is False
    ''' only while Print(False) is running.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the last workbook bytes built by Print and is returned by PDF; it stays Nothing until
    ''' a print has produced output.
    ''' </summary>
    Private _pdf As Byte()


    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EX")
        ButtonToolTip = "Exportar para Excel"
        SetCustomTemplate("ReportExcel")

        ' A direct click runs the private Print while _send is True, so a click always downloads.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Passes the ButtonText computed in the constructor back through the same helper.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The flag must be set before the inner Print reads it, and it goes back to True so later
        ' clicks download again.
        _send = send
        Print()
        _send = True
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' A new empty dictionary is returned on each call, so changes a caller makes to it are
            ' not kept.
            Return New Dictionary(Of ReportDataNeeded, Boolean)
        End Get
    End Property


    Private Sub Print()
        Dim x = SessionHelper.GetFromSession.Report.Blocos

        ' A missing or empty list shows a warning and returns, leaving _pdf and any earlier output
        ' unchanged.
        If x Is Nothing OrElse x.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Return
        End If

        Const s1 As Short = 64
        Const s2 As Short = 31
        Const algnment = i9.ExcelManager.HorizontalAlignment.Center
        Const w = 10
        ' This is the largest turma count of any block; for example, blocks with 2, 5 and 3 turmas
        ' give 5. It is the second argument of the header Turmas cell, where every other cell
        ' passes 1.
        Dim m = x.Max(Function(bloco) bloco.Item2.Count)

        'Init Export
        Dim rowsArr As New List(Of Cell())

        Dim cl As New List(Of Cell)
        cl.Add(New Cell("Bloco", 1, s2, algnment))
        cl.Add(New Cell("Data", 1, s2, algnment))
        cl.Add(New Cell("Hora", 1, s2, algnment))
        cl.Add(New Cell("Turmas", m, s2, algnment))
        rowsArr.Add(cl.ToArray)

        ' Rows with fewer turmas than m end earlier, so rows can differ in length.
        For Each item In x
            Dim cl2 As New List(Of Cell)
            cl2.Add(New Cell(item.Item1.NomeBloco, 1, s1, algnment))
            cl2.Add(New Cell(item.Item1.Dia, 1, s1, algnment))
            cl2.Add(New Cell(item.Item1.Hora, 1, s1, algnment))
            For Each t In item.Item2
                cl2.Add(New Cell(t.Turma & " - " & t.Escola, 1, s1, algnment))
            Next
            rowsArr.Add(cl2.ToArray)
        Next

        Using xlsx As New PrettyXLSX()
            xlsx.AddShet(rowsArr, "Blocos", w, 0)
            _pdf = xlsx.AsByteArray
            ' The bytes are stored before the branch, so PDF returns them whether the file is
            ' downloaded or published as a message tagged with the session id.
            If _send Then SendFile(_pdf, "Blocos.xlsx", InovarMais.Core.Shared.DownloadContentType.xlsx) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Blocos", ".xlsx", InovarMais.Core.Shared.DownloadContentType.xlsx))
        End Using
    End Sub

End Class
