Namespace DW

    ''' <summary>
    ''' The evaluation periods of the warehouse. Several names share a value: P1, Primeiro and First
    ''' are the first period; S2 (second semester) is stored as the third value; T3 (third test)
    ''' as the fourth.
    ''' </summary>
    Public Enum PeriodsEnum
        Primeiro = 1
        P1 = 1
        First = 1
        Segundo = 2
        P2 = 2
        Second = 2
        Terceiro = 3
        P3 = 3
        Third = 3
        Period3 = 3
        S2 = 3
        T3 = 4
        Aula = 4
        EMR = 5
        SM = 6
        AnualBeforeExams = 7
        GlobalSecondPeriod = 8
        GlobalThirdPeriod = 9
    End Enum

    ''' <summary>How the school year is divided.</summary>
    Public Enum TipoOrganizacao
        Horario3PeriodosTradicionais = 0
        Horario2Semestres = 1
        Horario3Testes = 2
    End Enum

    ''' <summary>Regular teaching (all its names) or professional teaching.</summary>
    Public Enum TipoEnsino
        Regular = 0
        Basico = 0
        EnsinoBasico = 0
        Geral = 0
        Secundario = 0
        Avaliacao = 0
        Profissional = 1
        ProfissionalSecundario = 1
    End Enum

    Public Enum NivelDeEnsino
        PreEscolar = 1
        PrimeiroCiclo = 2
        SegundoCiclo = 3
        TerceiroCiclo = 4
        Secundario = 5
    End Enum

    ''' <summary>The kinds of absence, by the codes of table tipofalta (1 NJ ... 5 NA).</summary>
    Public Enum AbsenceTypeEnum
        PRESENT = 0
        NJ = 1
        Injustificada = 1
        INJ = 1
        NJD = 2
        PorJustificar = 2
        J = 3
        Justificada = 3
        I = 4
        Indisciplina = 4
        FaltasDisciplinares_FD_PorParteDoAluno = 4
        NA = 5
        AusenciaDisciplina = 5
        DispensaParcial = 6
        DispensaTotal = 7
        FaltasJustificadasFADM_FINJ_PorParteDoAluno = 8
        SemRegisto = 9
    End Enum

    Public Enum GenderEnum
        Todos = 0
        Masculino = 1
        Feminino = 2
    End Enum

    ''' <summary>The situations of an enrolment, by the codes of table situacaomatricula (1 Normal ... 9 RegistoAnulado).</summary>
    Public Enum RegistrationSituationEnum
        Normal = 1
        Repetente = 2
        Repeated = 2
        Integrado = 3
        OrdemInscricao = 4
        Transferido = 5
        TransferedInLoco = 5
        Desistencia = 6
        Reingresso = 7
        ErroUtilizador = 8
        RegistoAnulado = 9
        Anulada = 9
    End Enum

End Namespace
