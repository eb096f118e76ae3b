' Collects print options for a grades and disciplines report and passes them to whoever subscribes
' to OnEscolheuOpcoes. On load, text boxes and defaults come from the application configuration,
' which also decides whether GroupBox3 is enabled. Three check-box handlers share
' _manualCheckChanging so that ckbDisciplinas and ckbDiscMatricula are never both checked. The
' print button closes the form, builds a PrePrintDTO and fires the callback with sixteen
' positional values.
Imports EnsinoBasico.DTOs
Imports Infrastructure
Imports EnsinoBasico.Backoffice
Imports Infrastructure.Helpers
Imports EnsinoBasico.Entities

Partial Public Class JEscolhaNotasDisciplinasS12
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Subscribers receive the arguments by position, so their order must match the call in
    ''' btGravar_Click.
    ''' </summary>
    Public OnEscolheuOpcoes As Action(Of Boolean, Boolean, Boolean, Boolean, Boolean, String, String, Boolean, Boolean, String, Boolean, Boolean,
                                             PrePrintDTO, Boolean, Boolean, Boolean)
    ''' <summary>
    ''' Set while one handler changes another check box, so the handler raised by that change
    ''' returns at once instead of reacting in turn.
    ''' </summary>
    Private _manualCheckChanging As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Me.IsInDesignMode Then
            Return
        End If

        UiExtensions.SetFormatText(txtComent, EnsinoBasico.Resources.Lang.Periodo.ToLower)

    End Sub

    Private Sub JEscolhaNotasDisciplinasS12_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Me.IsInDesignMode Then Return

        ' Defaults to No, so MostrarEMR is False unless the user picks rbtnSim.
        rbtnNao.Checked = True

        GroupBox3.Enabled = ApplicationHelper.GetFromApplication().Config.PermiteImpressaoWord

        'Texto do rodapé do boletim de matriculas
        If Not String.IsNullOrWhiteSpace(ApplicationHelper.GetFromApplication().Config.TextoRodapeBoletimMatriculas) Then
            txtTextoRodape.Text = ApplicationHelper.GetFromApplication().Config.TextoRodapeBoletimMatriculas
        End If
        If Not String.IsNullOrWhiteSpace(ApplicationHelper.GetFromApplication().Config.TituloRodape) Then
            txtTituloObs.Text = ApplicationHelper.GetFromApplication().Config.TituloRodape
        End If
        If Not String.IsNullOrWhiteSpace(ApplicationHelper.GetFromApplication().Config.TextoTopoBoletim) Then
            txtComent.Text = ApplicationHelper.GetFromApplication().Config.TextoTopoBoletim
        End If

    End Sub

    Private Sub ckbNotas_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ckbNotas.CheckStateChanged
        _manualCheckChanging = True
        ' Checking ckbNotas picks a discipline mode: ckbDisciplinas is cleared if ckbDiscMatricula
        ' is checked and checked otherwise. Unchecking ckbNotas changes nothing.
        If ckbNotas.Checked Then ckbDisciplinas.Checked = Not ckbDiscMatricula.Checked
        _manualCheckChanging = False
    End Sub

    Private Sub ckbDisciplinas_CheckedChanged(sender As Object, e As EventArgs) Handles ckbDisciplinas.CheckedChanged
        If _manualCheckChanging Then Return
        _manualCheckChanging = True
        ' When this box becomes checked, the other is cleared. When it becomes unchecked, the
        ' other is left alone, so both may end unchecked.
        If ckbDiscMatricula.Checked Then ckbDiscMatricula.Checked = Not ckbDisciplinas.Checked
        _manualCheckChanging = False
    End Sub

    Private Sub ckbDiscMatricula_CheckedChanged(sender As Object, e As EventArgs) Handles ckbDiscMatricula.CheckedChanged
        If _manualCheckChanging Then Return
        _manualCheckChanging = True
        If ckbDisciplinas.Checked Then ckbDisciplinas.Checked = Not ckbDiscMatricula.Checked
        _manualCheckChanging = False
    End Sub

    Private Sub btGravar_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        Dim MostrarEMR = rbtnSim.Checked

        Me.Close()
        Me.Dispose()

        Dim dto As New PrePrintDTO
        ' ComEnsinoArticulado is set after Print receives the DTO, and that same object becomes
        ' the thirteenth callback argument.
        PreImpressao_AutorizacaoSaida2.Print(dto)
        dto.ComEnsinoArticulado = ckbEnsinoArticulado.Checked

        ' With no subscriber, the form only closes and the chosen options are dropped.
        If OnEscolheuOpcoes IsNot Nothing Then _
                OnEscolheuOpcoes(ckbNotas.Checked, ckbDisciplinas.Checked, rbtBoletim.Checked, MostrarEMR, ckbEMR.Checked,
                                 txtComent.Text, txtTextoRodape.Text, rbtWord.Checked, ckbAnoTurma.Checked, txtTituloObs.Text,
                                 ckbDiscMatricula.Checked, ckbMostraTranferencia.Checked, dto, rbtnMostrarConsentimentos_Sim.Checked,
                                 rbtnMostrarEnquadramento_Sim.Checked, rbtnLegendaFolhaSeparada_Sim.Checked)
    End Sub

    Private Sub JEscolhaNotasDisciplinasS12_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub GroupBox5_Click(sender As Object, e As EventArgs) Handles GroupBox5.Click
    End Sub
End Class
