' Collects report-printing options (all students or not, PDF or ZIP output, annulments,
' blank-sheet pre-print and, optionally, filled PDAs) and passes them to listeners through two
' events. The constructor adds the pre-print control and shows the PDA checkbox only when asked,
' Load sets the defaults, and the save button closes the form before raising both events.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared
Public Class JEscolhe_Periodo_TodosAlunos_PDFouDOC_ComAnulacoes
    Inherits FormBase
    Public Event SelecionouOpcoes As Action(Of Integer, Boolean, DownloadContentType, String, Boolean, Boolean, Boolean)
    Public Event SelecionouOpcoesComPDA As Action(Of Integer, Boolean, DownloadContentType, String, Boolean, Boolean, Boolean, Boolean)
    Dim _preprintFolhaEmBranco As PreImpressao_FolhaEmBrancoSeparar
    Public Sub New(Optional pda As Boolean = False)
        'This call is required by the Windows Form designer.
        InitializeComponent()
        _preprintFolhaEmBranco = New PreImpressao_FolhaEmBrancoSeparar
        ckbPDAsPreenchidas.Visible = pda
        ' In the designer, the runtime pre-print control is not added to the panel.
        If IsInDesignMode Then Exit Sub
        pnlPaginacaoSegura.Controls.Add(_preprintFolhaEmBranco)
    End Sub

    Private Sub JEscolhe_Periodo_Estatistica_PDFouDOC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The format choice can only be changed when configuration allows Word printing; otherwise
        ' the PDF default set below stays.
        gbFormato.Enabled = ApplicationHelper.GetFromApplication.Config.PermiteImpressaoWord
        rbtnNao.Checked = True
        rbtPDF.Checked = True
    End Sub

    'Fechando a form sem passar pelos botões da form
    Private Sub JEscolhe_Periodo_TodosAlunos_PDFouDOC_ComAnulacoes_FormClosing(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing without the buttons disposes the form and raises no event.
        Me.Dispose()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Detached so the Close below does not run this handler; disposal happens explicitly
        ' afterwards.
        RemoveHandler Me.FormClosing, AddressOf JEscolhe_Periodo_TodosAlunos_PDFouDOC_ComAnulacoes_FormClosing
        ' The period is always 3, whatever the user picks.
        Dim periodo As Integer = 3
        Dim todosAlunos As Boolean = rbtnSim.Checked
        ' If neither format is checked, the type stays at its default and the extension stays
        ' empty.
        Dim contentType As DownloadContentType = Nothing
        Dim ext As String = ""

        Select Case True
            Case rbtPDF.Checked
                contentType = DownloadContentType.PDF
                ext = ".pdf"

            Case rbtDoc.Checked
                contentType = DownloadContentType.ZIP
                ext = ".zip"

        End Select

        Dim internalFE As Boolean
        internalFE = _preprintFolhaEmBranco.GetSelectedValue

        Me.Close()
        Me.Dispose()
        ' Both events are always raised, in this order; the PDA variant inserts the PDA flag
        ' before the annulments flag.
        RaiseEvent SelecionouOpcoes(periodo, todosAlunos, contentType, ext, ckbComAnulacoes.Checked, internalFE, rbtSim.Checked)
        RaiseEvent SelecionouOpcoesComPDA(periodo, todosAlunos, contentType, ext, ckbPDAsPreenchidas.Checked, ckbComAnulacoes.Checked, internalFE, rbtSim.Checked)
    End Sub
End Class
