' A dialog that collects document output options and hands them to a caller-supplied callback. The
' caller assigns SelecionouOpcoes and may call Populate to disable the Word choice. On save, the
' form reads its controls, closes and disposes itself, then invokes the callback. The footer and
' print-date checkboxes are kept consistent with each other.
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Controls

Public Class JOpsAta
    Inherits FormBase

    ''' <summary>
    ''' The arguments, in order, are: separate sheet, footer, format, file extension, attachment,
    ''' print date, participants, logos, rbtnSim and rbtnSim_NomeReduzido.
    ''' </summary>
    Public SelecionouOpcoes As Action(Of Boolean, Boolean, DownloadContentType, String, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)

    Public Sub Populate(blockWord As Boolean)
        rbtDoc.Enabled = Not blockWord
    End Sub

#Region "Événements"

    Private Sub JEscolhe_SeparaActaReuniao_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The format group is enabled only when the application config permits Word printing; PDF
        ' is always preselected.
        gbFormato.Enabled = ApplicationHelper.GetFromApplication().Config.PermiteImpressaoWord
        rbtPDF.Checked = True
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' If neither radio button is checked, format keeps the enum's default and the extension
        ' stays empty.
        Dim format As DownloadContentType = Nothing
        Dim cFormat As [String] = ""
        Select Case True
            Case rbtPDF.Checked
                format = DownloadContentType.Pdf
                cFormat = ".pdf"
            Case rbtDoc.Checked
                format = DownloadContentType.Word
                ' The Word output is given a .zip extension rather than a Word one.
                cFormat = ".zip"
        End Select

        Me.Close()
        Me.Dispose()
        If SelecionouOpcoes IsNot Nothing Then
            SelecionouOpcoes.Invoke(ckbFolhaSeparada.Checked, ckbRodape.Checked, format, cFormat, ckbAnexo.Checked, ckbDataImpressao.Checked, ckbParticipantes.Checked, chkLogos.Checked, rbtnSim.Checked, rbtnSim_NomeReduzido.Checked)
        End If
    End Sub

    Private Sub JEscolhe_SeparaActaReuniao_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

#End Region

#Region "Métodos"
    Private Sub ckbRodape_CheckedChanged(sender As Object, e As EventArgs) Handles ckbRodape.CheckedChanged
        ' Unchecking the footer also clears the print date, so the print date is never kept
        ' without a footer.
        If ckbRodape.Checked = False Then
            ckbDataImpressao.Checked = False
        End If
    End Sub

    Private Sub ckbDataImpressao_CheckedChanged(sender As Object, e As EventArgs) Handles ckbDataImpressao.CheckedChanged
        ' Checking the print date forces the footer on. The two handlers trigger each other but
        ' cannot loop, because each one acts only in a single direction.
        If ckbDataImpressao.Checked Then
            ckbRodape.Checked = True
        End If
    End Sub
#End Region

End Class
