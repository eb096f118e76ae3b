' Provides a print-options panel that lets the user pick PDF, Word or Excel output and writes that
' choice into the shared print-options object. On load, PDF is selected, and the Word and Excel
' buttons are enabled only as the application configuration allows. BadDataOn reports whether a
' format is chosen, and Print copies the selected format and the footer checkbox into the options.
' The footer checkbox is shown only while Excel is selected and is cleared whenever it is hidden.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared

''' <summary>
''' Esta classe corresponde a um controle de utilizador. Trata-se de um container 
''' de outros controlos.
''' As caraterísticas visuais são manipuladas = por sua vez, por outra classe de
''' apresentação no Web.
''' </summary>
Partial Public Class PreImpressao_PDF_DOC_Excel
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

#Region "METODOS DA INTERFACE IMPRE"

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim err As New List(Of String)
        ' Adds one message only when none of the three buttons is checked; an empty list means the
        ' choice is acceptable.
        If Me.rbtExcel.Checked = False AndAlso Me.rbtPDF.Checked = False AndAlso Me.rbtDoc.Checked = False Then
            err.Add("Tem que selecionar um formato.")
        End If

        Return err
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' The footer flag is copied for every format, but it can be True only with Excel, because
        ' the Excel CheckedChanged handler clears it otherwise.
        opcoes.ExcelComRodape = ckbComRodape.Checked

        ' Excel and Word both give a .zip extension, while PDF gives .pdf; if no button is
        ' checked, Extensao and Formato keep the values the caller passed in.
        If Me.rbtExcel.Checked = True Then
            opcoes.Extensao = ".zip"
            opcoes.Formato = DownloadContentType.ExcelOPENXML
        ElseIf Me.rbtDoc.Checked = True Then
            opcoes.Extensao = ".zip"
            opcoes.Formato = DownloadContentType.WordOPENXML
        ElseIf Me.rbtPDF.Checked = True Then
            opcoes.Extensao = ".pdf"
            opcoes.Formato = DownloadContentType.Pdf
        End If
    End Sub

    Private Sub PreImpressao_PDF_Excel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim appHelper = ApplicationHelper.GetFromApplication()
        ' PDF is checked first, so a valid choice exists even when configuration disables Word and
        ' Excel.
        Me.rbtPDF.Checked = True
        Me.rbtDoc.Enabled = appHelper.Config.PermiteImpressaoWord
        Me.rbtExcel.Enabled = appHelper.Config.PermiteImpressaoExcel
    End Sub

#End Region

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub rbtExcel_CheckedChanged(sender As Object, e As EventArgs) Handles rbtExcel.CheckedChanged
        Me.ckbComRodape.Visible = rbtExcel.Checked

        ' Clearing the hidden checkbox stops a footer request left over from an Excel choice from
        ' reaching Print.
        If Me.ckbComRodape.Visible = False Then
            ckbComRodape.Checked = False
        End If

    End Sub
End Class
