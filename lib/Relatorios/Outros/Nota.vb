' Layout Relatorios.Formula.Nota: the report view and the data types its callers fill.

Namespace Relatorios.Formula

    Public Class Nota

        Public Property Averbamentos As String
        Public Property Nome As String
        Public Property Num_Matricula As String
    End Class

End Namespace
