' Layout family Relatorios.Alunos.EB033: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB033

    Public Class Construtor

        Public Property IDRelatorio As String
        Public Property MostraDataImpressao As Boolean
    End Class

End Namespace
