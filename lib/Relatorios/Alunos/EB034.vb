' Layout family Relatorios.Alunos.EB034: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB034

    Public Class Construtor

        Public Property Escola As String
        Public Property IDRelatorio As String
        Public Property MostraDataImpressao As Boolean
    End Class

End Namespace
