' Layout family Relatorios.Alunos.EB209_RTP_PEI_PIT: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB209_RTP_PEI_PIT

    Public Enum Relatorio
        PEI
        ProgramaPersonalizadoParaEducacaoInclusiva_MedidasIndividuaisDeSuporte
        ProjetoIndividualTRansicaoEB23
    End Enum

End Namespace
