' A report-format picker: checking the PDF, Excel or Word box disposes and closes the form, then
' passes the matching DownloadContentType to the PodeImprimir callback if one is set.
Imports System.Data.SqlClient
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports ServiceStack.Text

Public Class JEscolherTipoRelatorioProfissional

    ' Flag: Indica o tipo de Relatório a Imprimir/Download
    ' Value = 1 - Formato Excel
    ' Value = 2 - Formato Word
    ' Value = 4 - Formato PDF (Default)

    Public PodeImprimir As Action(Of DownloadContentType)

    Private Sub BtFechar_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the Excel box's visibility changes; when it is hidden, Excel cannot be picked.
    ''' </summary>
    Public Sub PopulateForm(ByVal MostraExcel As Boolean)
        Me.CkbExcel.Visible = MostraExcel
    End Sub

    ''' <summary>
    ''' The Checked test means unchecking does nothing; the callback runs after Dispose, so it
    ''' should not use this form's controls.
    ''' </summary>
    Private Sub CkbPDF_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CkbPDF.CheckedChanged
        If Me.CkbPDF.Checked Then
            Me.Dispose()
            Me.Close()

            If PodeImprimir IsNot Nothing Then
                PodeImprimir(DownloadContentType.Pdf)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same order as PDF: close first, then callback with Excel.
    ''' </summary>
    Private Sub CkbExcel_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CkbExcel.CheckedChanged
        If Me.CkbExcel.Checked Then
            Me.Dispose()
            Me.Close()

            If PodeImprimir IsNot Nothing Then
                PodeImprimir(DownloadContentType.Excel)
            End If

        End If
    End Sub


    ''' <summary>
    ''' Same pattern, passing Word.
    ''' </summary>
    Private Sub chkWord_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWord.CheckedChanged
        If Me.chkWord.Checked Then
            Me.Dispose()
            Me.Close()

            If PodeImprimir IsNot Nothing Then
                PodeImprimir(DownloadContentType.Word)
            End If
        End If
    End Sub

End Class
