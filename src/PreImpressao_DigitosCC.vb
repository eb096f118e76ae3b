' A pre-print option panel that sets one flag on the shared print options and never reports bad
' data.
Imports InovarDal.Orm

Public Class PreImpressao_DigitosCC
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function


    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' The flag is the inverse of the checkbox, so a ticked box turns the digits off.
        opcoes.ComDigitosCC = Not ckbImp.Checked
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

  
End Class
