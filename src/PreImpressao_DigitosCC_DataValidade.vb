' A pre-print option panel where one checkbox controls two print flags. It never reports bad data.
Imports InovarDal.Orm

Public Class PreImpressao_DigitosCC_DataValidade
    Implements ImPrePrintable


    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function


    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Both flags take the inverse of the same box, so ticking it removes both from the print
        ' together.
        opcoes.ComDigitosCC = Not ckbImp.Checked
        opcoes.ComDataValidadeDocIdent = Not ckbImp.Checked

    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub


End Class
