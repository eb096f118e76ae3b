Namespace InovarServices

    Partial Public Class DadosExtraTurmaService

        ''' <summary>A service over the regular classes' extra data.</summary>
        Public Shared ReadOnly Property Factory As DadosExtraTurmaService
            Get
                Return New DadosExtraTurmaService()
            End Get
        End Property

    End Class

End Namespace
