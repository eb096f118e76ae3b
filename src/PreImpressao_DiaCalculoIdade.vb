''' <summary>
''' User control that turns the choice between two radio buttons into the age-calculation day
''' written into the caller's PrePrintDTO.
''' </summary>
Public Class PreImpressao_DiaCalculoIdade
    Inherits Gizmox.WebGUI.Forms.UserControl


    Implements ImPrePrintable
#Region " Extraido de ImPrePrintable "

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Dim badList As New List(Of String)


        ' Nothing is ever added, so this panel reports no bad data.
        Return badList
    End Function


    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' 1 stands for 1 September and 15 for 15 September. 0 only results if neither option is
        ' checked.
        Dim diaCalculoIdade = If(rbtnUmSetembro.Checked, 1, 0)
        ' This check runs after the first one, so 15 wins if both options are checked.
        If rbtnQuinzeSetembro.Checked Then diaCalculoIdade = 15
        opcoes.DiaCalculoIdade = diaCalculoIdade
    End Sub


    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

#End Region

End Class
