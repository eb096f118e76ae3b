' A dialog where the user picks a school term, a yes/no option and an output format, then hands
' those choices to caller-supplied callbacks. On load it preselects the session's current term,
' "No" and PDF, and enables the format group only when the application config allows Word
' printing. On save it reads the choices, closes and disposes itself, then invokes whichever
' callbacks are set.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared

Public Class JEscolhe_Periodo_TodosAlunos_PDFouDOC
    Inherits FormBase

    Public Sub New(Optional pda As Boolean = False)
        InitializeComponent()

        If Not IsInDesignMode Then
            ' The checkbox is shown only when the dialog is built with pda True, and its value
            ' reaches only SelecionouOpcoesComPDA.
            Me.ckbPDAsPreenchidas.Visible = pda
            Me.GroupBox1.SetFormatText(Resources.Lang.Periodo)
            Me.rbt1Periodo.SetFormatText(Resources.Lang.Periodo)
            Me.rbt2Periodo.SetFormatText(Resources.Lang.Periodo)
            Me.rbt3Periodo.SetFormatText(Resources.Lang.Periodo)
        End If
    End Sub

    ''' <summary>
    ''' Callers assign one or both callbacks, and each one that is set is invoked on save.
    ''' </summary>
    Public SelecionouOpcoes As Action(Of Integer, Boolean, DownloadContentType, String)
    Public SelecionouOpcoesComPDA As Action(Of Integer, Boolean, DownloadContentType, String, Boolean)
    'deve fechar e da dispose no form ao sair da tela.
    Private Sub JEscolhe_Periodo_TodosAlunos_PDFouDOC_FormClosing(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub JEscolhe_Periodo_Estatistica_PDFouDOC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.gbFormato.Enabled = ApplicationHelper.GetFromApplication.Config.PermiteImpressaoWord
        ' A session period outside 1 to 3 leaves no term button checked.
        Select Case SessionHelper.GetFromSession.AnoLectivo.Periodo
            Case 1
                Me.rbt1Periodo.Checked = True
            Case 2
                Me.rbt2Periodo.Checked = True
            Case 3
                Me.rbt3Periodo.Checked = True
        End Select

        Me.rbtnNao.Checked = True
        Me.rbtPDF.Checked = True
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' Starts from the session period so that value is passed on when no term button is
        ' checked.
        Dim periodo As Integer = SessionHelper.GetFromSession.AnoLectivo.Periodo

        Dim comAnoIdentico As Boolean = Me.rbtnSim.Checked
        ' If neither format button is checked, the type keeps its default value and the extension
        ' stays empty.
        Dim tipoArquivoRetorno As DownloadContentType = Nothing
        Dim tipoExtensao As String = ""

        Select Case True

            Case Me.rbt1Periodo.Checked
                periodo = 1
            Case Me.rbt2Periodo.Checked
                periodo = 2
            Case Me.rbt3Periodo.Checked
                periodo = 3
        End Select

        Select Case True
            Case Me.rbtPDF.Checked
                tipoArquivoRetorno = DownloadContentType.Pdf
                tipoExtensao = ".pdf"
            ' The Word option is delivered as a zip archive, so the extension is ".zip" rather
            ' than a document extension.
            Case Me.rbtDoc.Checked
                tipoArquivoRetorno = DownloadContentType.Zip
                tipoExtensao = ".zip"
        End Select

        Me.Close()
        Me.Dispose()

        If SelecionouOpcoes IsNot Nothing Then
            SelecionouOpcoes.Invoke(periodo, comAnoIdentico, tipoArquivoRetorno, tipoExtensao)
        End If
        If SelecionouOpcoesComPDA IsNot Nothing Then
            SelecionouOpcoesComPDA.Invoke(periodo, comAnoIdentico, tipoArquivoRetorno, tipoExtensao, Me.ckbPDAsPreenchidas.Checked)
        End If
    End Sub
End Class
