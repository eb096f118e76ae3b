' Lets the user edit the school's stored opening text and choose an output format. PopulateForm
' loads that text. The print button saves it trimmed, builds a PrePrintDTO, closes the form and
' passes the DTO to the PodeImprimir callback.
Imports GUICommuns.MensagensPerso
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.Models
Imports InovarProfissionalDAL.DAL

Public Class JEscolherDadosP015
    Inherits FormBase
    Private sEscola As New EscolaService
    Public PodeImprimir As Action(Of PrePrintDTO)

    Public Sub PopulateForm()
        Me.txtTexto.Text = sEscola.GetTextoInicialCertidaoHabilitacoes(ApplicationHelper.GetFromApplication.Escola.ID)
    End Sub

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        Dim oDto As New PrePrintDTO()

        ' The text is saved before the format is read, so it persists even when no callback is
        ' set.
        sEscola.SaveTextoInicialCertidaoHabilitacoes(ApplicationHelper.GetFromApplication.Escola.ID, Trim(Me.txtTexto.Text))

        ' If no option is checked, the DTO keeps its constructor defaults.
        If Me.rbtExcel.Checked Then
            oDto.Extensao = ".zip"
            oDto.Formato = DownloadContentType.Excel
        ElseIf Me.rbtDoc.Checked Then
            oDto.Extensao = ".zip"
            oDto.Formato = DownloadContentType.Word
        ElseIf Me.rbtPDF.Checked Then
            oDto.Extensao = ".pdf"
            oDto.Formato = DownloadContentType.Pdf
        End If
        Me.Dispose()
        Me.Close()
        If (PodeImprimir IsNot Nothing) Then
            PodeImprimir.Invoke(oDto)
        End If
    End Sub

End Class
