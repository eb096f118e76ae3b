Namespace DL54

    ''' <summary>A subject as the DL 54 measures name it: the subject, its option group and its kind (component).</summary>
    Public Class DL54_Disciplina
        Public Property Id As Integer
        Public Property IdGrupo As Integer
        Public Property IdTipo As Integer

        ''' <summary>The same subject; semGrupo (professional courses) compares the subject and kind only.</summary>
        Public Function IsEqual(outra As DL54_Disciplina, Optional semGrupo As Boolean = False) As Boolean
            If outra Is Nothing Then Return False
            Return Id = outra.Id AndAlso IdTipo = outra.IdTipo AndAlso (semGrupo OrElse IdGrupo = outra.IdGrupo)
        End Function

        Public Function IsEqual(idDisciplina As Integer, idGrupo As Integer, idTipo As Integer) As Boolean
            Return Id = idDisciplina AndAlso Me.IdGrupo = idGrupo AndAlso Me.IdTipo = idTipo
        End Function
    End Class

    ''' <summary>A subject with its short and long names and the offer shifts of it.</summary>
    Public Class DL54_DisciplinaComNome
        Public Property Disciplina As New DL54_Disciplina
        Public Property NomeReduzido As String
        Public Property NomeExtenso As String
        Public Property IdsOfertaTurnos As New List(Of Integer)

        Public Sub New()
        End Sub

        Public Sub New(idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, nomeReduzido As String, nomeExtenso As String, Optional idsOfertaTurnos As IEnumerable(Of Integer) = Nothing)
            Disciplina = New DL54_Disciplina With {.Id = idDisciplina, .IdGrupo = idGrupo, .IdTipo = idTipo}
            Me.NomeReduzido = nomeReduzido
            Me.NomeExtenso = nomeExtenso
            If idsOfertaTurnos IsNot Nothing Then Me.IdsOfertaTurnos = idsOfertaTurnos.ToList()
        End Sub
    End Class

    ''' <summary>A subject and the students who have an accommodation in it.</summary>
    Public Class DL54_DisciplinaIdsAlunos
        Inherits DL54_Disciplina
        Public Property IdsAlunos As New List(Of Integer)
    End Class

    ''' <summary>A category of measures (universal, selective, additional, ...).</summary>
    Public Class DL54_Categoria
        Public Property Id As Integer
        Public Property Descricao As String
        Public Property DescricaoPlural As String
        Public Property Ordem As Integer
    End Class

    ''' <summary>A category with the measures of it that a student has.</summary>
    Public Class DL54_Medida_Categoria
        Inherits DL54_Categoria
        Public Property Medidas As New List(Of String)
    End Class

    ''' <summary>The categories of measures of one student.</summary>
    Public Class DL54_AlunoCategoriasMedidas
        Public Property IdAluno As Integer
        Public Property CategoriasMedidas As New List(Of DL54_Medida_Categoria)
    End Class

    ''' <summary>A measure of a student's process: its category, description, order and subjects.</summary>
    Public Class DL54_Medida
        Public Property IdAluno As Integer
        Public Property IdCategoria As Integer
        Public Property Categoria As String
        Public Property CategoriaPlural As String
        Public Property Descricao As String
        Public Property Ordem As Integer
        Public Property Disciplinas As String
    End Class

    ''' <summary>How effective the measures were judged: Eficazes, PoucoEficazes, NadaEficazes.</summary>
    Public NotInheritable Class DL54_AvaliacaoMedidas
        Public ReadOnly Property Id As Integer
        Public ReadOnly Property Descricao As String

        Private Sub New(id As Integer, descricao As String)
            Me.Id = id
            Me.Descricao = descricao
        End Sub

        Public Shared ReadOnly Eficazes As New DL54_AvaliacaoMedidas(1, "Eficazes")
        Public Shared ReadOnly PoucoEficazes As New DL54_AvaliacaoMedidas(2, "Pouco eficazes")
        Public Shared ReadOnly NadaEficazes As New DL54_AvaliacaoMedidas(3, "Nada eficazes")
        Public Shared ReadOnly Todas As DL54_AvaliacaoMedidas() = {Eficazes, PoucoEficazes, NadaEficazes}

        Public Shared Function FromId(id As Integer) As DL54_AvaliacaoMedidas
            Return Todas.FirstOrDefault(Function(x) x.Id = id)
        End Function

        Public Function IsEqual(outra As DL54_AvaliacaoMedidas) As Boolean
            Return outra IsNot Nothing AndAlso outra.Id = Id
        End Function

        Public Overrides Function ToString() As String
            Return Descricao
        End Function
    End Class

    ''' <summary>The evaluation of a subject's measures: the effectiveness and the remarks.</summary>
    Public Class DL54_Avaliacao
        Public Property EficaciaMedidas As DL54_AvaliacaoMedidas
        Public Property Obs As String

        Public Function TemAvaliacao() As Boolean
            Return EficaciaMedidas IsNot Nothing
        End Function
    End Class

    ''' <summary>A subject of a student and the evaluation of its measures.</summary>
    Public Class DL54_AvaliacaoDisciplina
        Public Property Disciplina As DL54_Disciplina
        Public Property Avaliacao As DL54_Avaliacao
    End Class

    ''' <summary>A student (by process number) with the subjects whose measures got one effectiveness.</summary>
    Public Class DL54_EstatisticaAlunoDisciplinas
        Public Property IdAluno As Integer
        Public Property Processo As String
        Public Property NomeAluno As String
        Public Property OrdemAluno As Integer
        Public Property TipoAvaliacao As DL54_AvaliacaoMedidas
        Public Property Disciplinas As New List(Of DL54_DisciplinaComNome)

        ''' <summary>The subjects' names joined with commas; abreviado gives the short names.</summary>
        Public Function GetDisciplinasFormatted(abreviado As Boolean) As String
            Return String.Join(", ", Disciplinas.Select(Function(d) If(abreviado AndAlso Not String.IsNullOrEmpty(d.NomeReduzido), d.NomeReduzido, d.NomeExtenso)))
        End Function
    End Class

    ''' <summary>An accommodation (a measure's concrete support), in its category and measure.</summary>
    Public Class DL54_Acomodacao
        Public Property Id As Integer
        Public Property Descricao As String
        Public Property Ordem As Integer
        Public Property Categoria As DL54_Categoria
    End Class

    ''' <summary>An accommodation with, for each subject, the students who have it there.</summary>
    Public Class AcomodacoesAlunosDisciplinas
        Public Property Acomodacao As DL54_Acomodacao
        Public Property NomeMedida As String
        Public Property OrdemMedida As Integer
        Public Property DisciplinaAlunos As New List(Of DL54_DisciplinaIdsAlunos)

        ''' <summary>By measure, then category, then the accommodation's own order.</summary>
        Public Shared Function DefaultOrder(lista As IEnumerable(Of AcomodacoesAlunosDisciplinas)) As List(Of AcomodacoesAlunosDisciplinas)
            Return lista.OrderBy(Function(x) x.OrdemMedida).ThenBy(Function(x) x.Acomodacao.Categoria.Ordem).ThenBy(Function(x) x.Acomodacao.Ordem).ToList()
        End Function
    End Class

    ''' <summary>The class data of a process: the class, school, year and level of the student's enrolment.</summary>
    Public Class DL54_TurmaProcesso
        Public Property IdMatricula As Integer
        Public Property IdEscola As Integer
        Public Property AnoAluno As String
        Public Property NivelEnsino As String
        Public Property DadosTurma As New DL54_DadosTurma
    End Class

    Public Class DL54_DadosTurma
        Public Property NomeTurmaComAno As String
        Public Property Aplicacao As InovarMais.Core.Shared.AppItem
    End Class

    ''' <summary>The identification of needs of a process: who signalled it and when, why, the strategies, the class and the measures.</summary>
    Public Class DL54_IdentificacaoNecessidades
        Public Property IdAluno As Integer
        Public Property NomeSinalizador As String
        Public Property DataSinalizacao As Date
        Public Property Fundamentacao As String
        Public Property EstrategiasDificuldades As String
        Public Property Turma As DL54_TurmaProcesso
        Public Property Medidas As New List(Of DL54_Medida)
    End Class

    ''' <summary>A signature for reports: the office and the name.</summary>
    Public Class DL54_Assinatura
        Public Property Cargo As String
        Public Property Nome As String
    End Class

End Namespace
