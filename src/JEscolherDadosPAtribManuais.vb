''' <summary>
''' Two dialogs gather print options, close themselves, and then pass those options to a callback
''' the caller assigns to PodeImprimir. The first checks an optional date range and picks one output
''' format from three checkboxes that clear each other. It sends the format, the range flag and the
''' dates as short date strings. PopulateForm seeds its dates, and the Inicio flag keeps the format
''' handlers inactive until that runs. The second dialog passes a single checkbox state.
''' </summary>
Public Class JEscolherDadosP103
    ''' <summary>
    ''' Evento q faz o download do ficheiro em pdf/excel
    ''' </summary>
    ''' <remarks></remarks>
    Public PodeImprimir As Action(Of InovarMais.Core.Shared.DownloadContentType, Boolean, String, String)

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        ' Dates are checked only when the range is enabled; a start date later than the end date
        ' shows a warning and returns with the dialog still open.
        If (chkIntervaloDatas.Checked = True) AndAlso (Me.DTPDataInicio.Value > DTPDataFim.Value) Then
            MyMsg.W("A Data de Inicio não pode ser maior do que a Data de Fim.", "Validação de Informação")
            Return
        End If

        Dim d1 As String = ""
        Dim d2 As String = ""
        ' Pdf stays the default when no box is ticked; otherwise the first ticked box in the order
        ' PDF, Word, Excel wins.
        Dim opcaoDownload As InovarMais.Core.Shared.DownloadContentType = InovarMais.Core.Shared.DownloadContentType.Pdf
        Select Case True
            Case CkbPDF.Checked
                opcaoDownload = InovarMais.Core.Shared.DownloadContentType.Pdf
            Case chkWord.Checked
                opcaoDownload = InovarMais.Core.Shared.DownloadContentType.Word
            Case CkbExcel.Checked
                opcaoDownload = InovarMais.Core.Shared.DownloadContentType.Excel
        End Select

        'Datas
        If (chkIntervaloDatas.Checked = True) Then
            d1 = Me.DTPDataInicio.Value.ToShortDateString
            d2 = Me.DTPDataFim.Value.ToShortDateString
        End If

        MyBase.Dispose()
        Me.Close()

        ' The callback fires only after the form has closed.
        If PodeImprimir IsNot Nothing Then PodeImprimir(opcaoDownload, chkIntervaloDatas.Checked, d1, d2)
    End Sub

    Public Sub PopulateForm()
        Inicio = True

        'Preenche as datas
        Me.DTPDataInicio.Value = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInicio1Periodo.Date
        Me.DTPDataFim.Value = Date.Now

        Me.pnlIntervaloDatas.Visible = False
        Inicio = False
    End Sub

    Private Sub chkIntervaloDatas_CheckedChanged(sender As Object, e As EventArgs) Handles chkIntervaloDatas.CheckedChanged
        Me.pnlIntervaloDatas.Visible = chkIntervaloDatas.Checked
    End Sub

    Private Sub chkWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkWord.CheckedChanged
        If Inicio then Exit sub 
        ' Unticking a box does not tick another, so all three can end up clear, which falls back
        ' to Pdf.
        If chkWord.Checked Then
            CkbExcel.Checked = False
            CkbPDF.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Inicio starts True, so the three format handlers do nothing until PopulateForm ends.
    ''' </summary>
    private Inicio as boolean = True
    Private Sub CkbExcel_CheckedChanged(sender As Object, e As EventArgs) Handles CkbExcel.CheckedChanged
        If Inicio then Exit sub 
        If CkbExcel.Checked Then
            chkWord.Checked = False
            CkbPDF.Checked = False
        End If
    End Sub

    Private Sub CkbPDF_CheckedChanged(sender As Object, e As EventArgs) Handles CkbPDF.CheckedChanged
        If Inicio then Exit sub 
        If CkbPDF.Checked Then
            chkWord.Checked = False
            CkbExcel.Checked = False
        End If
    End Sub
End Class

Public Class JEscolherDadosP105
    Public PodeImprimir As Action(Of Boolean)

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        MyBase.Dispose()
        Me.Close()

        If PodeImprimir IsNot Nothing Then PodeImprimir(CkbCelulasHorario.Checked)
    End Sub

    Public Sub PopulateForm()

    End Sub

End Class
