''' <summary>
''' Asks only whether to order by number within the class, presets that choice from configuration
''' for one school in PopulateForm, and passes it to the PodeImprimir callback on print.
''' </summary>
Public Class JEscolherDadosP073

    Public PodeImprimir As Action(Of Boolean)

    Public Sub PopulateForm()
        If Vars.SingularCases.EscolaProfissionalIxtalor() Then
            Me.chkOrdemNumeroTurma.Checked = Not ApplicationHelper.GetFromApplication().Config_profissional.NumPautaTurmaProcesso
        End If
    End Sub

    Private Sub BtImprimir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtImprimir.Click
        Me.Close()
        Me.Dispose()
        If PodeImprimir IsNot Nothing Then
            PodeImprimir.Invoke(Me.chkOrdemNumeroTurma.Checked)
        End If
    End Sub
End Class
