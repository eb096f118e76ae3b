' Layout Relatorios.Alunos.S15: the further options its callers give.

Namespace Relatorios.Alunos

    Partial Public Class S15

        Partial Public Class Construtor
            ''' <summary>True when the sheet is printed as the S015X variant.</summary>
            Public Property RelatorioS015X As Boolean
        End Class

    End Class

End Namespace
