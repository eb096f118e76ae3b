' Dialog form where the user picks a questionnaire and then the classes to print for it.
' PopulateForm must be called first, since it stores the helper that every later filter uses. Each
' change of questionnaire reloads the class selector. Print checks for a selection, closes the
' form and raises OnImprimir with the questionnaire value and the chosen classes.
Imports Caracterizacao
Imports Caracterizacao.Config.Dimensao
Imports InovarMais.Core.Extensions.Objects
Imports InovarServices.DALDTOs
Public Class JEscolheQuestionarioETurmas
    Inherits InovarMais.Core.Web.FormBase
    Public Event OnImprimir As Action(Of String, List(Of DTOTurmas))
    Private _helper As CaracterizacaoTurmaHelper

    Public Sub PopulateForm(helper As CaracterizacaoTurmaHelper)
        _helper = helper

        SetFiltroQuestionarios()
    End Sub
    Private Sub SetFiltroQuestionarios()
        ' The handler is detached while the combo is filled, so filling does not trigger extra
        ' reloads; the selector is refreshed once explicitly, then the handler is reattached.
        RemoveHandler cbxQuestionarios.SelectedValueChanged, AddressOf cbxQuestionarios_SelectedValueChanged

        Dim aQuestionarios = _helper.Questionarios
        Gui.FillCombo(cbxQuestionarios, aQuestionarios, "Nome", "ID")

        FiltrarPorQuestionario()

        AddHandler cbxQuestionarios.SelectedValueChanged, AddressOf cbxQuestionarios_SelectedValueChanged
    End Sub
    Private Sub cbxQuestionarios_SelectedValueChanged(sender As Object, e As EventArgs)
        FiltrarPorQuestionario()
    End Sub
    Private Sub FiltrarPorQuestionario()
        ctrSeleccionarTurmas.PopulateForm(_helper.GetTurmas(cbxQuestionarios.SelectedValue.ToString))
    End Sub
    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click

        Dim aListTurmas As New List(Of DTOTurmas)
        aListTurmas.AddRange(ctrSeleccionarTurmas.DaTurmasSeleccionadas)

        ' With no class selected the user is warned and the form stays open.
        If Not aListTurmas.Any Then
            MyMsg.W("Não selecionou qualquer turma.")
            Exit Sub
        End If

        ' The selected classes were already copied into aListTurmas, so that list is still passed
        ' to subscribers after the form is disposed.
        Close()
        Dispose()

        RaiseEvent OnImprimir(cbxQuestionarios.SelectedValue, aListTurmas)
    End Sub
End Class
