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
        Public Property Tipo As TipoOrganizacao
        Public Property Disponivel As Boolean
        Public Property Periodos As New List(Of OrganizacaoPeriodo)

        Public Enum TipoOrganizacao
            Anual = 0
            Periodo = 1
            Trimestral = 2
            Semestral = 3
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
            PorPeriodos = 15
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
        End Class

        <Serializable>
        Public Class InstrumentosCriteriosSemestre
            Public Property Instrumento As String
            Public Property DataInico As Date
            Public Property DataFim As Date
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
        Public Property Id As Integer
        Public Property Descricao As String
        Public Property PrettyName As String
        Public Property Seccao As String
        Public Property Seccoes As New List(Of String)
        Public Property Tipo As Integer
        Public Property Ordem As Integer
        Public Property Ativo As Boolean
    End Class

    <Serializable>
    Public Class ComentariosPlanoTurma
        Public Property IdConfigurador As Integer
    End Class

End Namespace
