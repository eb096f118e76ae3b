' Objects of the identification database's ORM model that the program passes around.

Namespace InovarDal.IdentOrmModel

    ''' <summary>A period (moment of evaluation) of an organisation of the school year.</summary>
    <Serializable>
    Public Class OrganizacaoPeriodo
        Public Property Id As Integer
        Public Property IdOrganizacao As Integer
        ''' <summary>For an intercalar moment, the period it belongs to.</summary>
        Public Property IdOrganizacaoPeriodoBase As Integer
        Public Property Designacao As String
        Public Property DesignacaoCurta As String
        Public Property DesignacaoExtensaIntercalarCurta As String
        Public Property Inicio As Date
        Public Property Fim As Date
        Public Property TemDataFim As Boolean
        Public Property Intercalar As Boolean
        Public Property Ativo As Boolean
        ''' <summary>The classic period (1, 2 or 3) that the moment stands for.</summary>
        Public Property PeriodoClassico As Integer
    End Class

    ''' <summary>An organisation of the school year (periods, semesters, ...).</summary>
    <Serializable>
    Public Class Organizacao
        Public Property Id As Integer
        Public Property AnoLetivo As Integer
        Public Property Designacao As String
        Public Property Tipo As TipoOrganizacao
        Public Property Disponivel As Boolean
        Public Property Periodos As New List(Of OrganizacaoPeriodo)

        Public Enum TipoOrganizacao
            Anual = 0
            Periodo = 1
            Trimestral = 2
            Semestral = 3
            Semestre_1 = 17
            Semestre_2 = 18
            Trimestre = 4
            Semestre = 5
            Quadrimestre = 6
            Periodos = 7
            Semestres = 8
            Horario2Semestres = 9
            Horario3Testes = 10
            Horario3PeriodosTradicionais = 11
            JardimInfancia = 12
            EscolaBasica = 13
            DSGOrganizacaoAssitidaModular = 14
            ' The classic periods under the name that A01C reads them by.
            PorPeriodos = Periodo
            PorSemestres = 16
        End Enum
    End Class

    <Serializable>
    Public Class Atas
        Public Enum TipoAta
            ConselhoTurma = 0
            Departamento = 1
            Grupo = 2
            Profissional_DC = 3
        End Enum
    End Class

    <Serializable>
    Public Class CriteriosSemestre
        <Serializable>
        Public Class AnosCriteriosAvaliacaoSemestres
            Public Property Ano As Integer
            Public Property Disciplina As Integer
            Public Property IDCurriculo As Integer
            Public Property IDGrupoOpcaoDisciplinar As Integer
            Public Property IDModulo As Integer
            Public Property Dominios As New List(Of DominiosCriteriosAvaliacaoSemestres)
        End Class

        <Serializable>
        Public Class DominiosCriteriosAvaliacaoSemestres
            Public Property Dominio As String
            ''' <summary>Weight of the domain, in percent.</summary>
            Public Property Peso As Decimal
            Public Property Instrumentos As New List(Of InstrumentosCriteriosSemestre)

            ''' <summary>An instrument's weight (percent of the domain) as a percent of the whole.</summary>
            Public Function ConverteValorParaBasePesoDominio(valor As Decimal) As Decimal
                Return valor * Peso / 100D
            End Function

            ''' <summary>The weight of a period (none counts 0) as a percent of the whole.</summary>
            Public Function ConverteValorParaBasePesoDominio(valor As PesoPeriodo) As Decimal
                If valor Is Nothing Then Return 0D
                Return ConverteValorParaBasePesoDominio(valor.Peso)
            End Function

            ''' <summary>The domain's name and its instruments' names; returns the name.</summary>
            Public Function GetValueByCulture(ByRef valor As KeyValuePair(Of String, String())) As String
                valor = New KeyValuePair(Of String, String())(Dominio, Instrumentos.Select(Function(i) i.Instrumento).ToArray())
                Return Dominio
            End Function
        End Class

        <Serializable>
        Public Class InstrumentosCriteriosSemestre
            Public Property Instrumento As String
            Public Property DataInico As Date?
            Public Property DataFim As Date?

            ''' <summary>The same start date as DataInico.</summary>
            Public Property DataInicio As Date?
                Get
                    Return DataInico
                End Get
                Set(value As Date?)
                    DataInico = value
                End Set
            End Property
            Public Property Pesos As New List(Of PesoPeriodo)
        End Class

        ''' <summary>The weight of an instrument in one period.</summary>
        <Serializable>
        Public Class PesoPeriodo
            Public Property Periodo As Integer
            Public Property Peso As Decimal
        End Class
    End Class

    <Serializable>
    Public Class ConfiguradorPlanoTurma
        Public Enum Seccoes
            Caracterizacao = 0
            CalendarioEscolar = 1
            Criterios = 2
            Horario = 3
            PAA = 4
            Planificacao = 5
            RecolhaTextoCriterios = 6
            Resumo = 7
            ATAreuniao = 8
            AREEnovoModelo = 9
            ActividadesEnriquecimento = 10
            Outro = 11
            DL54 = 12
            FaltasMotivos = 13
            EstatisticoEB135a = 14
            ComportamentoAluno = 15
        End Enum

        Public Enum Tipos
            CaixaTexto = 0
            TabelaGenerica = 1
            TabelaGenericaComColunasPredefinidas = 2
        End Enum

        Public Property Id As Integer
        Public Property IdPlano As Integer
        Public Property Descricao As String
        Public Property PrettyName As String
        Public Property Seccao As Seccoes
        Public Property Tipo As Tipos
        Public Property Ordem As Integer
        Public Property Ativo As Boolean
        Public Property Landscape As Boolean
        Public Property PrimeiraLinhaCabecalho As Boolean
        ''' <summary>The template table: rows of cells; a cell with text is fixed, an empty one is answered.</summary>
        Public Property DadosTabela As New List(Of List(Of String))
    End Class

    <Serializable>
    Public Class ComentariosPlanoTurma
        Public Property Id As Integer
        Public Property IdConfigurador As Integer
        Public Property Comentario As String
        ''' <summary>The answers to a table: rows of cells.</summary>
        Public Property DadosTabela As New List(Of List(Of String))
        ''' <summary>The answers to a table with one row per student.</summary>
        Public Property DadosTabelaAlunos As New List(Of LinhaAluno)

        <Serializable>
        Public Class LinhaAluno
            Public Property IdMatricula As Integer
            Public Property Linhas As New List(Of String)
        End Class
    End Class

    ''' <summary>A person who is not a user and took part in a meeting.</summary>
    <Serializable>
    Public Class OutroElementoAta
        Public Property Servico As String
        Public Property Nome As String
    End Class

    ''' <summary>The structure (kind of body) that holds meetings of other kinds.</summary>
    <Serializable>
    Public Class EstruturaAta
        Public Property Id As Integer
        Public Property Designacao As String
    End Class

    ''' <summary>The minutes of a meeting of another structure.</summary>
    <Serializable>
    Public Class AtaOutras
        Public Property Id As Integer
        Public Property IdEstruturaAta As Integer
        Public Property Numero As Integer
        Public Property Data As Date
        Public Property IdSala As Integer
        Public Property IdUtilizadorPresidente As Integer
        Public Property IdUtilizadorSecretario As Integer
        Public Property TextoAta As String
        Public Property OrdemDeTrabalhos As New List(Of String)
        Public Property OutrosElementos As New List(Of OutroElementoAta)
        Public Property IdsAnexos As New List(Of Integer)
    End Class

    <Serializable>
    Public Class Departamento
        Public Property Id As Integer
        Public Property Designacao As String
    End Class

    ''' <summary>The minutes of a department's or a group's meeting.</summary>
    <Serializable>
    Public Class AtaDepartamento
        Public Property Id As Integer
        Public Property Tipo As Atas.TipoAta
        Public Property IdDepartamento As Integer
        Public Property Grupo As String
        Public Property Numero As Integer
        Public Property Data As Date
        Public Property IdSala As Integer
        Public Property IdPresidente As Integer
        Public Property IdSecretario As Integer
        Public Property TextoAta As String
        Public Property OrdemDeTrabalhos As New List(Of String)
        Public Property OutrosElementos As New List(Of OutroElementoAta)
        Public Property IdsAnexos As New List(Of Integer)
        ''' <summary>The teachers (ids) present, by recruitment group.</summary>
        Public Property GruposDepartamento As New Dictionary(Of String, List(Of Integer))
    End Class

    ''' <summary>A class of adult education and training (EFA).</summary>
    <Serializable>
    Public Class EFATurma
        Public Property Id As Integer
        Public Property Designacao As String
        Public Property DataInicio As Date?
        Public Property DataFim As Date?
        Public Property IdDocenteMediador As Integer
    End Class

    ''' <summary>An evaluation criterion (version 2): a sub-domain of a domain with its weights.</summary>
    <Serializable>
    Public Class CriteriosAvalV2
        Public Property Id As Integer
        ''' <summary>The course (curriculum) of the criterion.</summary>
        Public Property IDCurriculo As Integer
        ''' <summary>The curricular year (0 for every year).</summary>
        Public Property Anocurricular As Integer
        Public Property IDDisciplina As Integer
        Public Property IDGrupoOpcaoDisciplinar As Integer
        ''' <summary>The period (OrganizacaoPeriodo) of the criterion.</summary>
        Public Property IDPeriodoLetivo As Integer
        Public Property IDModulo As Integer
        Public Property IDDominio As Integer
        Public Property IDSubDominio As Integer
        Public Property Peso As Decimal
        Public Property DataInico As Date?
        Public Property DataFim As Date?
        Public Property Pesos As New List(Of CriteriosSemestre.PesoPeriodo)

        ''' <summary>The weight of the criterion in a period (0 when it has none).</summary>
        Public Function PesoDoPeriodo(periodo As Integer) As Decimal
            Dim p = Pesos.FirstOrDefault(Function(x) x.Periodo = periodo)
            Return If(p Is Nothing, 0D, p.Peso)
        End Function
    End Class

    <Serializable>
    Public Class SubDominios
        Public Property Pk_SubDominio As Integer
        Public Property Designacao As String

        ''' <summary>The same key as Pk_SubDominio.</summary>
        Public ReadOnly Property Id As Integer
            Get
                Return Pk_SubDominio
            End Get
        End Property

        ''' <summary>The same key as Pk_SubDominio.</summary>
        Public ReadOnly Property IDSubDominio As Integer
            Get
                Return Pk_SubDominio
            End Get
        End Property
    End Class

    ''' <summary>The area of education and training of an artistic course.</summary>
    <Serializable>
    Public Class CursoAreaEducacaoFormacaoArtistico
        Public Property Id As Integer
        Public Property CodigoInterno As String
        Public Property NomeAEF As String
    End Class

End Namespace
