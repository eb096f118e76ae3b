''' <summary>
''' Pre-print option with a yes radio button. Print stores whether it is checked in
''' SoDisciplinasComNotas, and BadDataOn never reports errors because it returns an empty list.
''' </summary>
Public Class PreImpressao_DisciplinasComNotas
    Inherits Gizmox.WebGUI.Forms.UserControl


    Implements ImPrePrintable
#Region " Extraido de ImPrePrintable "

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Dim badList As New List(Of String)


        Return badList
    End Function


    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.SoDisciplinasComNotas = rbtnSim.Checked
    End Sub


    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

#End Region

End Class
