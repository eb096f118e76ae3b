' A pre-print option panel that copies one checkbox straight into the print options and never
' reports bad data.
Imports InovarDal.Orm

Public Class PreImpressao_IncluirExamesExternos
    Implements ImPrePrintable


    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Unlike the two digit panels, this flag is not inverted: a ticked box means the exams are
        ' included.
        opcoes.IncluirExamesExternos = ckbExame.Checked

    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
