' A dialog that collects report options (ASE yes or no, a trimmed observation text, PDF or Word
' output, whether to include the address, and a document-id choice) and passes them to the caller
' through SelecionouOpcoes when Save is clicked. The constructor looks up the student's address,
' Load resets the defaults, and ComMorada tracks the address checkbox.
Imports InovarDestaques
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core

Public Class JEscolhe_ASE_Observacoes

    Public Event SelecionouOpcoes As Action(Of Boolean, String, InovarMais.Core.Shared.DownloadContentType, String, Boolean, Boolean)
    ''' <summary>
    ''' Flipped on every CheckedChanged, so it matches the checkbox only because both start
    ''' unchecked.
    ''' </summary>
    Private ComMorada As Boolean

    Public Sub New(ByVal pkAluno As Integer)

        ' Esta chamada é exigida pelo Windows Form Designer.
        InitializeComponent()

        Dim aService As New InovarServices.EnsinoBasico.AlunoService
        chkPreencheMorada.Tag = aService.GetMorada(pkAluno)
    End Sub

    Private Sub JEscolhe_Periodo_Estatistica_PDFouDOC_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        gbFormato.Enabled = ApplicationHelper.GetFromApplication.Config.PermiteImpressaoWord
        ' The label counts the characters left. With a MaxLength of 500 it starts at 500 and drops
        ' to 480 after 20 characters are typed.
        lblObs.Text = txtObs.MaxLength
        rbtASE_Nao.Checked = True
        chkPreencheMorada.Checked = False

        txtObs.Text = ""

        ' In Cabo Verde the document-id option is checked by default.
        Select Case InovarServices.Culture.GetCountry
            Case InovarServices.Culture.Country.CaboVerde
                rbDocId.Checked = True

        End Select

        lblObs.SendToBack()
        txtObs.BringToFront()
    End Sub


    Private Sub JEscolhe_ASE_Observacoes_FormClosing(sender As System.Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        Me.Close()
        Me.Dispose()

        Dim ContentType As InovarMais.Core.Shared.DownloadContentType
        Dim formato As String = ""
        ' The first checked radio wins. Word output is delivered with a .zip extension.
        Select Case True
            Case rbtPDF.Checked
                ContentType = InovarMais.Core.Shared.DownloadContentType.pdf
                formato = ".pdf"
            Case rbtDoc.Checked
                ContentType = InovarMais.Core.Shared.DownloadContentType._doc
                formato = ".zip"
        End Select
        RaiseEvent SelecionouOpcoes(rbtASE_Sim.Checked, Trim(txtObs.Text), ContentType, formato, ComMorada, rbDocId.Checked)
    End Sub


    Private Sub txtObs_TextChanged(sender As Object, e As EventArgs) Handles txtObs.TextChanged
        lblObs.Text = txtObs.MaxLength - txtObs.TextLength
        Me.lblObs.Update()
    End Sub

    Private Sub chkPreencheMorada_CheckedChanged(sender As Object, e As EventArgs) Handles chkPreencheMorada.CheckedChanged
        ComMorada = Not ComMorada
    End Sub

End Class
