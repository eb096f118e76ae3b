' Layout family Relatorios.Alunos.Enums: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.Enums

    ''' <summary>
    ''' Members have no explicit values, so they number 0 to 18 in declaration order (Escola = 0,
    ''' NumTurma = 18). Inserting or reordering a member shifts every later value, and renaming one
    ''' changes its ToString text.
    ''' </summary>
    Public Enum NumeroAluno
        Escola
        Inoirsa
        NIAA
        N_Processo
        NumLista
        NumProcesso
        Numero
        NumeroOrdem
        NumeroOrdemTurma
        NumeroProcesso
        NumeroTurma
        Número_de_ordem_na_turma
        Número_de_processo
        Ordem
        PRocessoIndividual
        Pauta
        Processo
        Turma
        NumTurma
    End Enum

    ''' <summary>
    ''' Numbered 0 to 12 the same way, with JardimInfancia = 11 and EscolaBasica = 12, so new
    ''' members belong at the end.
    ''' </summary>
    Public Enum Organizacao
        Anual
        Disciplina_Modulo
        Nenhum
        Normal
        Periodos
        Quadrimestre
        Semestral
        Semestre
        Semestres
        Trimestral
        Trimestre
        JardimInfancia
        EscolaBasica
    End Enum

End Namespace
