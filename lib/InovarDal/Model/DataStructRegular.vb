' Settings of a class (turma) of the regular teaching, kept as structured data per class.

Namespace InovarDal.DataStructRegular

    ''' <summary>
    ''' Settings for exactly three periods: each has a start date, an end date and an intercalar
    ''' date, plus lock flags for that period and its intercalar moment. A fourth period would need
    ''' new properties. A Date that is never set stays at Date.MinValue.
    ''' </summary>
    <Serializable>
    Public Class ConfigTurmaAvaliacao
        Public Property UsaProposta As Boolean
        Public Property Inicio1P As Date
        Public Property Fim1P As Date
        Public Property Intercalar1P As Date
        Public Property Inicio2P As Date
        Public Property Fim2P As Date
        Public Property Intercalar2P As Date
        Public Property Inicio3P As Date
        Public Property Fim3P As Date
        Public Property Intercalar3P As Date
        ''' <summary>
        ''' Locks come in pairs for each period: the period itself and its intercalar moment. The
        ''' BloquearSinteses flags repeat that pattern for the syntheses.
        ''' </summary>
        Public Property Bloquear1P As Boolean
        Public Property Bloquear1PIntercalar As Boolean
        Public Property Bloquear2P As Boolean
        Public Property Bloquear2PIntercalar As Boolean
        Public Property Bloquear3P As Boolean
        Public Property Bloquear3PIntercalar As Boolean
        Public Property BloquearSinteses1P As Boolean
        Public Property BloquearSinteses1PIntercalar As Boolean
        Public Property BloquearSinteses2P As Boolean
        Public Property BloquearSinteses2PIntercalar As Boolean
        Public Property BloquearSinteses3P As Boolean
        Public Property BloquearSinteses3PIntercalar As Boolean
    End Class

    ''' <summary>
    ''' Holds the same kind of settings for an organisation of any number of periods. Periods lists
    ''' the organisation's moments, and ConfigExtra holds the per-period locks. Both lists start
    ''' empty, not Nothing.
    ''' </summary>
    <Serializable>
    Public Class ConfigTurmaAvaliacaoSemestres
        Public Property IdOrganizacao As Integer
        Public Property Periodos As New List(Of InovarDal.IdentOrmModel.OrganizacaoPeriodo)
        Public Property ConfigExtra As New List(Of ConfigComplementarPeriodos)

        ''' <summary>True when the class has an organisation of the year chosen.</summary>
        Public Function IsOrganizacaoValida() As Boolean
            ' Only a positive IdOrganizacao counts as chosen. The default 0 or a negative value
            ' means no organisation has been set.
            Return IdOrganizacao > 0
        End Function

        ''' <summary>
        ''' The extra settings for one period, named by IdPeriodo. Nothing here ties IdPeriodo to an
        ''' entry in Periodos.
        ''' </summary>
        <Serializable>
        Public Class ConfigComplementarPeriodos
            Public Property IdPeriodo As Integer
            Public Property Bloquear As Boolean
            Public Property BloquearSinteses As Boolean
            ''' <summary>
            ''' Nullable: Nothing means no date was given, while the two Booleans default to False.
            ''' </summary>
            Public Property BloquearPropostasData As Date?
        End Class
    End Class

    ''' <summary>
    ''' Each printed name is paired with an Ativo flag, so a name can be kept while it is left off
    ''' the print.
    ''' </summary>
    <Serializable>
    Public Class ConfigTurmaImpressao
        Public Property DT As String
        Public Property DTAtivo As Boolean
        Public Property Diretor As String
        Public Property DiretorAtivo As Boolean
        Public Property Secretario As String
        Public Property SecretarioAtivo As Boolean
        Public Property DataAtiva As Boolean
    End Class

    <Serializable>
    Public Class ConfigTurmaEstatistica
        Public Property Gravado As Boolean
        Public Property ContaMoral As Boolean
        Public Property MediaMerito As Decimal
    End Class

    <Serializable>
    Public Class ConfigTurmaSumario
        Public Property NumMinutos As Integer
        Public Property NumMinutosFaltas As Integer
        Public Property CalculaAulasPelosSumarios As Boolean
        Public Property CalcularFaltasCEFPorCurso As Boolean
        Public Property SumarioNaoLectivoRestritoAoHorario As Boolean
    End Class

    <Serializable>
    Public Class ConfigTurmaCaracterizacao
        ''' <summary>The questionnaire (its ID) of the class's characterisation.</summary>
        Public Property IdQuestionario As String

        ''' <summary>
        ''' Returns IdQuestionario unchanged, so it is Nothing when no questionnaire was set.
        ''' </summary>
        Public Function GetQuestionario() As String
            Return IdQuestionario
        End Function
    End Class

    <Serializable>
    Public Class ConfigTurmaComportamento
        ''' <summary>The behaviour grades that the class uses.</summary>
        Public Property Graus As New List(Of GrauComportamento)

        ''' <summary>
        ''' The Ativo flag lets a grade be switched off while it stays in Graus.
        ''' </summary>
        <Serializable>
        Public Class GrauComportamento
            Public Property Grau As Integer
            Public Property Descricao As String
            Public Property Ativo As Boolean
        End Class
    End Class

    ''' <summary>The class plan (configured in ConfiguradorPlanoTurma rows) that the class follows.</summary>
    <Serializable>
    Public Class ConfigTurmaPlano
        Public Property IdPlano As Integer
    End Class

End Namespace
