' A dialog that turns the user's choice of PDF or Word format and the ASE option into a
' PrePrintDTO, then closes and passes that DTO to the OnSelect callback.
Imports System.Web
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web

Public Class JEscolherDadosP020

    Inherits InovarMais.Core.Web.FormBase

    Public Property OnSelect As Action(Of PrePrintDTO)

    Private Sub JEscolhe_Periodo_Estatistica_PDFouDOC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Users can change the format only when the application config allows Word printing.
        gbFormato.Enabled = ApplicationHelper.GetFromApplication.Config.PermiteImpressaoWord
    End Sub

    Private Sub JEscolhe_ASE_Observacoes_FormClosing(sender As System.Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Dispose()
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As EventArgs) Handles btnSave.Click

        Dim preDto = New PrePrintDTO
        preDto.Ase = rbtASE_Sim.Checked

        ' If neither radio button is checked, Formato and Extensao keep their defaults.
        Select Case True
            Case rbtPDF.Checked
                preDto.Formato = DownloadContentType.Pdf
                preDto.Extensao = ".pdf"
            Case rbtDoc.Checked
                preDto.Formato = DownloadContentType.Doc
                preDto.Extensao = ".doc"
        End Select

        Me.Close()
        Me.Dispose()

        ' The callback runs after Close and Dispose, so it should rely only on the DTO and not on
        ' this form's controls.
        If OnSelect IsNot Nothing Then OnSelect.Invoke(preDto)

    End Sub

End Class
