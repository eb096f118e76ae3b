Imports InovarMais.Core

''' <summary>
''' Possibilita escolher entre imprimir com processo ou não
''' </summary>
Public Class PreImpressao_ComProcesso
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' Writes True unless the user changes it, since the designer checks Sim.
    ''' </summary>
    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComProcesso = rbtnSim.Checked
    End Sub

    ''' <summary>
    ''' Takes no optional parameters; anything passed is ignored.
    ''' </summary>
    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
