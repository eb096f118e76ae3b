''' <summary>
''' Lets the user choose which meeting officers to include in the printout and writes that choice
''' into the shared PrePrintDTO. The two checkboxes behave as a mutually exclusive pair, since
''' checking either one clears the other. BadDataOn always returns an empty list, so this panel
''' never reports a validation error.
''' </summary>
Public Class PreImpressao_ElementosReuniao
    Implements ImPrePrintable

    Enum ElementosReuniao
        Nenhum
        Presidente
        PresidenteSecretario
    End Enum

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' The president box is tested first, so it wins if both are somehow checked; neither
        ' checked gives Nenhum.
        If cbxPresidente.Checked Then
            opcoes.Elementos = ElementosReuniao.Presidente
        ElseIf cbxPresidenteSecretario.Checked Then
            opcoes.Elementos = ElementosReuniao.PresidenteSecretario
        Else
            opcoes.Elementos = ElementosReuniao.Nenhum
        End If
    End Sub

    Private Sub PreImpressao_Cargos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub cbxPresidente_CheckedChanged(sender As Object, e As EventArgs) Handles cbxPresidente.CheckedChanged
        ' Only a check clears the other box; unchecking leaves both clear.
        If cbxPresidente.Checked Then cbxPresidenteSecretario.Checked = False
    End Sub

    Private Sub cbxPresidenteSecretario_CheckedChanged(sender As Object, e As EventArgs) Handles cbxPresidenteSecretario.CheckedChanged
        If cbxPresidenteSecretario.Checked Then cbxPresidente.Checked = False
    End Sub
End Class
