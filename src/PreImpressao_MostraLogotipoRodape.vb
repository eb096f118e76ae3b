''' <summary>
''' Holds the footer-logo print option: Print copies whether the "Sim" button is checked, and
''' OpcionalMethod can retitle the group box.
''' </summary>
Public Class PreImpressao_MostraLogotipoRodape
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim bd As New List(Of String)

        Return bd
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.MostraLogotipoRodape = Me.rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        ' With no parameters, the existing title stays.
        If param.HasItems Then
            Me.GroupBox2.Text = param(0)
        End If
    End Sub
End Class
