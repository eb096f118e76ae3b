' Pre-print option control: Print copies the Sim control's Checked state into the options'
' ComIdade flag, and BadDataOn always returns a new, empty list.
Imports InovarMais.Core.Web

Public Class PreImpressao_ComIdade
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim returnValue As New List(Of String)


        Return returnValue
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComIdade = rbtnSim.Checked
    End Sub

    ''' <summary>
    ''' Accepts and ignores its arguments.
    ''' </summary>
    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
