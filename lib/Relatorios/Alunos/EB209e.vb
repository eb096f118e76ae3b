' Layout Relatorios.Alunos.EB209e: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' All data arrives through the constructor, as one Dados and the mostraLogotipoRodape flag
    ''' under the keys "d" and "mostraLogotipoRodape". No other method here passes data on.
    ''' </summary>
    Public Class EB209e
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB209e"
            DocumentName = "EB209e"
        End Sub

        Public Sub New(d As Global.Relatorios.Alunos.EB209e.Dados, mostraLogotipoRodape As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "d", d)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraLogotipoRodape", mostraLogotipoRodape)
        End Sub

        Public Class AssinaturaAlunoEE

            Public Property Descricao As String
            Public Property Nome As String

            ''' <summary>
            ''' Declaring the two-argument constructor removes VB's implicit parameterless one. This
            ''' empty constructor is what keeps New AssinaturaAlunoEE With {...} and parameterless
            ''' creation compiling.
            ''' </summary>
            Public Sub New()
            End Sub

            ''' <summary>
            ''' The name comes first and the description second, the reverse of the property order.
            ''' So New AssinaturaAlunoEE("X", "Y") sets Nome = "X" and Descricao = "Y".
            ''' </summary>
            Public Sub New(nome As String, descricao As String)
                Me.Nome = nome
                Me.Descricao = descricao
            End Sub
        End Class

        Public Class Dados

            Public Property AnoEscolaridade As Object
            Public Property AnoLetivo As String
            Public Property CabecalhoAssinaturas As String
            Public Property CabecalhoMedidas As String
            Public Property DataCriacaoRegisto As String
            Public Property DataDeNascimento As Object
            Public Property Escola As Object
            Public Property EstrategiasUltrapassarDificuldadesApresentadas As Object
            Public Property Idade As Object
            Public Property IDRelatorio As String
            Public Property Medidas As Object
            Public Property NivelEducacaoEnsino As Object
            Public Property Nome As Object
            ''' <summary>
            ''' Both lists start as Nothing, so a caller must assign a list before adding signatures
            ''' or names.
            ''' </summary>
            Public Property NomeAssinaturasAlunoEE As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB209e.AssinaturaAlunoEE)
            Public Property NomeResponsaveisSinalizacao As System.Collections.Generic.List(Of String)
            Public Property NomeTurma As Object
            Public Property RazoesIdentificacaoNecessidade As Object
            Public Property TituloRelatorio As String
        End Class

        Public Class Medida

            Public Property CategoriaPlural As String
            Public Property Descricao As String
            Public Property Disciplinas As Object

            ''' <summary>
            ''' Kept for the same reason as in AssinaturaAlunoEE: without it, the three-argument
            ''' constructor would be the only one.
            ''' </summary>
            Public Sub New()
            End Sub

            ''' <summary>
            ''' Parameters map in order onto the three properties, and Disciplinas is stored as
            ''' given with no type check.
            ''' </summary>
            Public Sub New(categoriaPlural As String, descricao As String, disciplinas As Object)
                Me.CategoriaPlural = categoriaPlural
                Me.Descricao = descricao
                Me.Disciplinas = disciplinas
            End Sub
        End Class
    End Class

End Namespace
