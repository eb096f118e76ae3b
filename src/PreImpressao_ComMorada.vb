' Pre-print option control built on UserControlBase: its Load handler preselects Sim, so unless
' the user changes it, Print copies True into the options' ComMorada flag.
Imports InovarMais.Core.Web

Public Class PreImpressao_ComMorada
    Inherits UserControlBase
    Implements ImPrePrintable

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComMorada = rbtSim.Checked
    End Sub


    ''' <summary>
    ''' Always returns an empty list, so this control reports no invalid data.
    ''' </summary>
    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim returnValue As New List(Of String)


        Return returnValue
    End Function

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub PreImpressao_ComMorada_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        rbtSim.Checked = True
    End Sub
End Class
