Imports System.Collections.Generic
Public Class PreImpressao_Sombreado
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the WebGUI Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Shading is on only when Sim is checked; Não starts checked, so an untouched panel prints
        ' without shading.
        opcoes.Sombreado = rbtnSim.Checked
    End Sub


    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
