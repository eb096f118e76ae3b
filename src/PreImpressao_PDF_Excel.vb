' Provides a print-options panel limited to PDF or Excel, which fills the shared print-options
' object with the chosen format. On load, PDF is selected and Excel is enabled only when
' configuration allows it. BadDataOn checks that one of the two formats is chosen, and Print then
' writes the extension, content type and footer flag. The footer checkbox follows the Excel
' button's state.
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
Partial Public Class PreImpressao_PDF_Excel
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

#Region "METODOS DA INTERFACE IMPRE"

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim err As New List(Of String)
        ' Returns one message when neither button is checked; callers treat an empty list as
        ' valid.
        If Me.rbtExcel.Checked = False AndAlso Me.rbtPDF.Checked = False Then
            err.Add("Tem que selecionar um formato.")
        End If

        Return err
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Footer is True only with Excel, since the CheckedChanged handler unticks the hidden
        ' checkbox.
        opcoes.ExcelComRodape = ckbComRodape.Checked

        ' Excel output uses a .zip extension; if nothing is checked, the options object is left
        ' unchanged apart from the footer flag.
        If Me.rbtExcel.Checked = True Then
            opcoes.Extensao = ".zip"
            opcoes.Formato = DownloadContentType.ExcelOPENXML
        ElseIf Me.rbtPDF.Checked = True Then
            opcoes.Extensao = ".pdf"
            opcoes.Formato = DownloadContentType.Pdf
        End If
    End Sub

    Private Sub PreImpressao_PDF_Excel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim appHelper = ApplicationHelper.GetFromApplication()
        ' Starting on PDF keeps a valid selection even when Excel is disabled by configuration.
        Me.rbtPDF.Checked = True
        Me.rbtExcel.Checked = False
        Me.rbtExcel.Enabled = appHelper.Config.PermiteImpressaoExcel
    End Sub

#End Region

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub rbtExcel_CheckedChanged(sender As Object, e As EventArgs) Handles rbtExcel.CheckedChanged
        Me.ckbComRodape.Visible = rbtExcel.Checked

        ' Unticking on hide keeps a PDF print from carrying the Excel footer option.
        If Me.ckbComRodape.Visible = False Then
            ckbComRodape.Checked = False
        End If

    End Sub
End Class
