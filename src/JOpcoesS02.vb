''' <summary>
''' Builds a PrePrintDTO from the template, ID-detail and output-format choices and passes it to the
''' Opcoes callback on Save. Load starts on PDF and enables Word only when the application config
''' allows it, which the template checkbox handler checks before switching to Word.
''' </summary>
Public Class JOpcoesS02
    Inherits InovarMais.Core.Web.FormBase

    Public Opcoes As Action(Of PrePrintDTO)

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Dim reportets = New PrePrintDTO()

        reportets.ModeloWordAPartir2022 = ckbModeloAPartir2022.Checked
        ' One checkbox drives both flags, so ticking ckbImp drops the CC digits and the document
        ' validity date together.
        reportets.ComDigitosCC = Not ckbImp.Checked
        reportets.ComDataValidadeDocIdent = Not ckbImp.Checked

        ' With neither radio checked, Extensao and Formato keep whatever the new DTO starts with.
        If rbtDoc.Checked Then
            reportets.Extensao = ".docx"
            reportets.Formato = InovarMais.Core.Shared.DownloadContentType.DocX
        ElseIf rbtPDF.Checked Then
            reportets.Extensao = ".pdf"
            reportets.Formato = InovarMais.Core.Shared.DownloadContentType.PDF
        End If

        Me.Close()
        Me.Dispose()

        If Opcoes IsNot Nothing Then
            Opcoes(reportets)
        End If

    End Sub

    Private Sub JOpcoesS17_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim app = ApplicationHelper.GetFromApplication()

        rbtPDF.Checked = True
        rbtDoc.Checked = False
        rbtDoc.Enabled = app.Config.PermiteImpressaoWord

    End Sub

    Private Sub ckbModeloAPartir2022_CheckedChanged(sender As Object, e As EventArgs) Handles ckbModeloAPartir2022.CheckedChanged

        If (ckbModeloAPartir2022.Checked AndAlso rbtDoc.Enabled) Then

            ' The template option switches output to Word when Word printing is allowed; clearing
            ' it leaves the format as chosen.
            rbtDoc.Checked = True
            rbtPDF.Checked = False

        End If

    End Sub
End Class
