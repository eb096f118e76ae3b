' Layout Relatorios.Alunos.BaseEB219_P117: the members of its rows that the services fill.

Namespace Relatorios.Alunos

    Partial Public Class BaseEB219_P117

        Partial Public Class Formula

            Partial Public Class FaltaInjustificadaPorRepor
                ''' <summary>
                ''' Tempos is an Integer and is 0 when unset; Data is a Date and is Date.MinValue
                ''' when unset; Disciplina stays Nothing.
                ''' </summary>
                Public Property Disciplina As String
                Public Property Data As Date
                Public Property Tempos As Integer
            End Class

            Partial Public Class FaltaJustificadaPorRepor
                ''' <summary>
                ''' Same three members and defaults as FaltaInjustificadaPorRepor, declared as a
                ''' separate class so the two lists keep distinct element types.
                ''' </summary>
                Public Property Disciplina As String
                Public Property Data As Date
                Public Property Tempos As Integer
            End Class

            Partial Public Class MedidaCorretiva
                ''' <summary>
                ''' Medida and Descricao are plain text beside the same Disciplina and Data pair.
                ''' </summary>
                Public Property Disciplina As String
                Public Property Data As Date
                Public Property Medida As String
                Public Property Descricao As String
            End Class

        End Class

    End Class

End Namespace
