' Defines the numbered IDs that identify menu entries and features in three application areas,
' plus a check that validates those numbers. Each area has its own thousand-wide block:
' AreaDocente values must lie in 1000–1999, AreaAdministrativa in 2000–2999 and AreaGestao in
' 3000–3999. TestIDs checks each enum against its block and also looks for any number used more
' than once, within one enum or across all three. Run it after adding or renumbering a member; it
' reports every problem it finds in a single message box.
Namespace App

''' <summary>
''' Esta classe foi criada a que correr namespaces diferentes com acessos diferentes.
''' Todos os elementos de menu e área docente são numerados, sendo que podem ser tratados 
''' de forma isolada com o seu controlo de acessos especifico.
''' 
''' Desta forma, o valor abaixo é gerado manualmente.
''' 
''' </summary>
Public Module AppStruct

    ''' <summary>
    ''' Teaching-area IDs, which TestIDs expects to fall between 1000 and 1999. Members are grouped
    ''' by prefix (Sumarios_, Avaliacoes_, ECT_ and so on), but the values are not sequential within
    ''' a group, so choose a new value by checking the whole set of all three enums, not just the
    ''' neighbouring lines.
    ''' </summary>
    Public Enum AreaDocente
        Eventos = 1001
        Inicial = 1002

        Sumarios_Professor = 1040
        Sumarios_Aulas = 1003
        Sumarios_ActividadesNaoLectivas = 1004
        Sumarios_Substituicao = 1005
        Sumarios_AulasApoio = 1006
        Sumarios_HorarioDocente = 1007
        Sumarios_HorarioTurma = 1008
        Sumarios_Planificacao = 1009

        Avaliacoes_SintesesDisciplinas = 1009
        Avaliacoes_SintesesDisciplinasSecundario = 1010
        Avaliacoes_SintesesGlobais = 1011
        Avaliacoes_SintesesGlobaisSecundario = 1012
        Avaliacoes_ClassificacoesVocacional = 1042 'Nota vocacional.
        Avaliacoes_ClassificacoesAlunos = 1013
        Avaliacoes_ClassificacoesAlunosSecundario = 1014
        Avaliacoes_ClassificacoesDisciplinas = 1015
        Avaliacoes_ClassificacoesDisciplinasSecundario = 1016
        Avaliacoes_Proposta = 1017
        Avaliacoes_PDAs = 1018
        Avaliacoes_PDAsSecundario = 1019

        AvaliacoesIntercalares_SintesesDisciplinas = 1020
        AvaliacoesIntercalares_SintesesGlobais = 1021
        AvaliacoesIntercalares_ClassificacoesAlunos = 1022
        AvaliacoesIntercalares_ClassificacoesDisciplinas = 1023
        AvaliacoesIntercalares_Proposta = 1024
        AvaliacoesIntercalares_PDAs = 1025

        AvaliacoesAgenda = 1041
        AvaliacoesTrimestreAngola = 1042
        AvaliacoesTrimestrePorAlunoAngola = 1042
        AvaliacoesTrimestrePautaAngola = 1043

        Avaliacoes_PautaDominiosEParametros = 3100
        AvaliacoesIntercalares_PautaDominiosEParametros = 3101

        Apoios_Grupos = 1026
        Apoios_Proposta = 1027
        Apoios_Relatorios = 1028

        NEE = 1029

        Reunioes_DirectorTurma = 1030
        Reunioes_EncEducacao = 1031

        Reunioes_Blocos = 1042

        ECT = 1032
        ECT_Empresas = 1035
        ECT_Estagio = 1036
        ECT_Assiduidade = 1037
        ECT_Sumarios = 1038
        ECT_Avaliacao = 1039
        ECT_Regulamento = 1045

        PAF = 1033

        Comunicacoes = 1034

        Sumarios_Cronograma = 1043

        Avaliacoes_Testes = 1044
    End Enum

    ''' <summary>
    ''' Administrative-area IDs, which TestIDs expects to fall between 2000 and 2999 inclusive.
    ''' </summary>
    Public Enum AreaAdministrativa
        Alunos_Habilitacoes = 2001
        Alunos_Identificacao = 2002
        Alunos_Matricula = 2003
        Alunos_MatriculaSecundario = 2004
        Alunos_Percurso = 2005
        Alunos_Horario = 2026

        Cursos = 2006
        Cursos_Curriculos = 2014
        Cursos_Parametros = 2015
        Cursos_Apoios = 2016
        Cursos_Manuais = 2017
        Cursos_Criterios = 2025

        Turmas_Curriculos = 2007
        Turmas_Matriculas = 2008
        Turmas_Horarios = 2009
        Turmas_Turnos = 2010
        Turmas_MarcacaoFaltas = 2018
        Turmas_Atas = 2019

        Exames = 2011

        Docente = 2012

        Docente_Reunioes = 2021
        Docente_FCT = 2022
        Docente_PAP = 2023

        FaltasSalaAula = 2019

        Diversos_DadosEscola = 2013

        Turmas_Cronograma = 2020
        EpocaRecuperacao = 2024
    End Enum


    ''' <summary>
    ''' Management-area IDs for charts, statistics, maps and reports, which TestIDs expects to fall
    ''' between 3000 and 3999 inclusive.
    ''' </summary>
    Public Enum AreaGestao
        GraficosB_Ano_Disciplinas = 3001
        GraficosB_Ano_Genero = 3002
        GraficosB_Ano_Global_Pre = 3003
        GraficosB_Ano_Global_PriCiclo = 3004
        GraficosB_Ano_Global_SegTerCiclo = 3005
        GraficosB_Ano_Social_Informatica = 3006
        GraficosB_Ano_Social_Habilitacoes = 3007
        GraficosB_Ano_Social_ASE = 3008
        GraficosB_Ano_Turmas = 3009
        GraficosB_Ano_Anologo = 3010
        GraficosB_Disciplina_Analogo = 3011
        GraficosB_Disciplina_Ano = 3012
        GraficosB_Disciplina_Genero = 3013
        GraficosB_Disciplina_Turma = 3014
        GraficosB_Professores = 3015
        GraficosB_Retencoes_Analogo = 3016
        GraficosB_Retencoes_Ano = 3017
        GraficosB_Retencoes_Turma = 3018
        GraficosB_Turma_Aproveitamento = 3019
        GraficosB_Turma_Disciplinas = 3020
        GraficosB_Turma_Evolucao = 3021
        GraficosB_Turma_Genero = 3022
        GraficosB_Turma_Social_Informatica = 3023
        GraficosB_Turma_Social_Habilitacoes = 3024
        GraficosB_Turma_Social_ASE = 3025

        GraficosS_Disciplinas_Aproveitamento = 3026
        GraficosS_Disciplinas_Medias = 3027
        GraficosS_Disciplinas_Positivas = 3028
        GraficosS_Turmas_Aproveitamento = 3029
        GraficosS_Turmas_Media = 3030
        GraficosS_Turmas_Positivas = 3031

        EstatisticaB_Alunos = 3032
        EstatisticaB_Docentes = 3033
        EstatisticaB_Disciplinas = 3034

        EstatisticaS_Alunos = 3035
        EstatisticaS_Excelencia = 3036
        EstatisticaS_TurmaDisciplina = 3037
        EstatisticaS_ExameGlobal = 3055

        EstatisticaS_ExameAluno = 3056

        EstatisticaS_AEC = 3060


        Filtros = 3038

        Mapas_Turmas_QTU1 = 3039
        Mapas_Turmas_QTU2 = 3040
        Mapas_Turmas_QTU3 = 3041
        Mapas_Turmas_QTU4 = 3042

        Relatorios = 3043

        Mapas_Apoios_CQAP1 = 3044
        Mapas_Apoios_CQAP2 = 3045
        Mapas_Apoios_CQAP3 = 3046
        Mapas_Apoios_CQAP4 = 3047

        Mapas_Transicao_CQTR1 = 3048
        Mapas_Transicao_CQTR2 = 3049
        Mapas_Transicao_CQTR3 = 3050
        Mapas_Transicao_CQTR4 = 3051
        Mapas_Transicao_CQTR5 = 3052

        Mapas_Historico_CQH1 = 3053
        Mapas_Historico_CQH2 = 3054

        GraficosExameDisciplina = 3055
        GraficosExamesTurma = 3056
        GraficosExameTurmaDisciplina = 3057

        Monitorizacao = 3058
        EstatisticaP = 3059

    End Enum


    ''' <summary>
    ''' Diagnostic routine that changes no state. It gathers every problem into one text and shows
    ''' it in a modal message box, or shows "IDs OK" when nothing was found.
    ''' </summary>
    Public Sub TestIDs()

        Dim msg As String = ""

        ' Enum.GetValues returns an array typed as the enum; the TryCast to Integer() depends on
        ' each of these enums having Integer as its underlying type, which gives plain numbers for
        ' the comparisons below.
        Dim ad = TryCast([Enum].GetValues(GetType(AreaDocente)), Integer())
        Dim aa = TryCast([Enum].GetValues(GetType(AreaAdministrativa)), Integer())
        Dim ag = TryCast([Enum].GetValues(GetType(AreaGestao)), Integer())


        ' Bounds are inclusive, so 1000 and 1999 pass while 999 or 2000 fail. Any number of
        ' offending members produces a single line that does not name them.
        If ad.Where(Function(x) (x < 1000) OrElse (x > 1999)).Count() > 0 Then
            msg += "Area Docente tem IDs fora do alcance." & vbCrLf
        End If

        If aa.Where(Function(x) (x < 2000) OrElse (x > 2999)).Count() > 0 Then
            msg += "Area Administrativa tem IDs fora do alcance." & vbCrLf
        End If

        If ag.Where(Function(x) (x < 3000) OrElse (x > 3999)).Count() > 0 Then
            msg += "Area Gestao tem IDs fora do alcance." & vbCrLf
        End If

        ' The three arrays are joined so that a number repeated inside one enum, or shared between
        ' two different enums, is caught by the same test.
        Dim existingids = ad.Concat(aa).Concat(ag)

        ' For each ID the whole sequence is scanned again and counted, so a value that occurs k
        ' times is returned k times. With n IDs this costs n*n comparisons, and existingids is
        ' re-enumerated on every pass.
        Dim rep = existingids.Where(Function(x) existingids.Where(Function(y) x = y).Count() > 1)

        If rep.Count() > 0 Then
            ' Distinct lists each repeated value once, e.g. a number that occurs three times
            ' appears a single time in the message.
            msg += "Os IDs '" + String.Join(", ", rep.Distinct()) + "' estao repetidos."
        End If

        ' An empty msg means every range check and the duplicate check passed.
        MsgBox(If(msg = "", "IDs OK", msg))
    End Sub

End Module
End Namespace
