' Collects print choices for a student report and hands them to the caller through PodeImprimir.
' The caller sets the callback and calls PopulateForm before showing the form. The two scope
' checkboxes exclude each other, and printing reads every control, disposes and closes the form,
' then fires the callback.
Imports InovarMais.Core.Web

Public Class JEscolherDadosP056

    ''' <summary>
    ''' Arguments in order: all students, observations, exit time, consents, enquadramentos,
    ''' separate legend sheet. If it is null, printing only closes the form.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, String, Boolean, Boolean, Boolean, Boolean)

    ''' <summary>
    ''' Hidden options are still read on print, so their Checked state is passed on even when
    ''' Relatorio108 is False.
    ''' </summary>
    Public Sub PopulateForm(Relatorio108 As Boolean)

        Me.chkHoraSaida.Visible = Relatorio108
        Me.chkIncluirConsentimentosEE.Visible = Relatorio108
        Me.chkIncluirEnquadramentosEE.Visible = Relatorio108
        Me.chkLegendaFolhaSeparada.Visible = Relatorio108

    End Sub

    Private Sub BtGravar_Click(sender As System.Object, e As System.EventArgs) Handles BtImprimir.Click

        ' Both boxes can be unchecked, because the handlers below only clear the other box.
        If Not CkbAlunoSeleccionado.Checked And Not CkbTodosAlunos.Checked Then

            MyMsg.W("Não indicou nenhuma opção", "Validação de dados")

        Else

            Dim todosAlunos As Boolean = CkbTodosAlunos.Checked
            Dim observacoes As String = Me.txtObservacoes.Text
            Dim horaSaida As Boolean = Me.chkHoraSaida.Checked
            Dim consentimentosEE As Boolean = Me.chkIncluirConsentimentosEE.Checked
            Dim enquadramentosEE As Boolean = Me.chkIncluirEnquadramentosEE.Checked
            Dim legendaFolhaSeparada As Boolean = Me.chkLegendaFolhaSeparada.Checked
            ' The values are copied to locals first because the controls are disposed here.
            Me.Dispose()
            Me.Close()
            PodeImprimir?.Invoke(todosAlunos, observacoes, horaSaida, consentimentosEE, enquadramentosEE, legendaFolhaSeparada)

        End If

    End Sub

    Private Sub CkbAlunoSeleccionado_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CkbAlunoSeleccionado.CheckedChanged

        If CkbAlunoSeleccionado.Checked Then

            CkbTodosAlunos.Checked = False

        End If

    End Sub

    Private Sub CkbTodosAlunos_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CkbTodosAlunos.CheckedChanged

        If CkbTodosAlunos.Checked Then

            CkbAlunoSeleccionado.Checked = False

        End If

    End Sub

    Private Sub EscolherDadosP056_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Me.Dispose()

    End Sub

End Class
