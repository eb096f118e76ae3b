''' <summary>
''' Implements ImPrePrintable for the grid option. BadDataOn never reports an error. Print sets
''' ComGrelha to rbtnSim.Checked, so having nothing selected counts the same as no grid.
''' </summary>
Public Class PreImpressao_ComGrelha
    Implements ImPrePrintable

#Region "Public Methods"

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComGrelha = rbtnSim.Checked
    End Sub

#End Region

#Region "IGA Beta"
    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
#End Region

End Class
