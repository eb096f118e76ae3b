' Builds the settings dialog shown before a report prints from a list of option codes, and passes
' the chosen settings back to the caller. A shared dictionary maps each Opcao to a Type.
' SetChildren fills it once, and both Open overloads call it before doing anything else. Each
' overload then looks up the requested codes, drops the ones with no mapping, and hands the
' resulting (Type, argument array) pairs to JEscolhePreImpressaoOpcoes. When the dialog raises
' Printed with a PrePrintDTO, SaveOptions may log it as JSON, and then the caller's action
' receives the same DTO.
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Collections
Imports Newtonsoft.Json

''' <summary>
''' Every member is Shared. Callers use one of the two Open overloads and never create an instance.
''' </summary>
Public Class PrePrint

    ''' <summary>
    ''' Codes a caller passes to Open to ask for a setting in the dialog. Members take implicit
    ''' values from 0 in declaration order, so inserting a member shifts the number of every later
    ''' one. A code only reaches the dialog if SetChildren gives it an entry; both Open overloads
    ''' filter out the others.
    ''' </summary>
    Public Enum Opcao
        Data
        Data_Hora
        DataInicio_DataTermo
        DatadoHorario
        Periodo
        Momentos
        MomentosIntercalares
        MomentosAnoLetivoIdAno
        PeriodoOuGlobal
        IndicacaoDoPeriodo
        TodosDocentes
        TodosAlunos
        TipoPontualidade
        Cargo
        Tempo_Horas
        Docente
        Trancado
        AssinaturaEncEdc
        Estatistica
        Estatistica_Mencoes
        DominiosNotas
        PDAs
        MudancaEscola
        TituloRodapeBoletimRenovacao
        TextoBoletimRenovacao
        TituloBoletimMatricula
        TituloParaObservacoes
        DadosDoAnoLectivoSeguinte
        ProsseguirEstudos
        Faltas_NotaExame
        Alunos4Nivel
        DisciplicasComManual
        ComAverbamento
        NivelEnsino
        NiveisEnsinoComDisciplinas
        ModuloVocacional
        EsconderDadosVazios
        TipoFaltas
        PDF_DOC
        PDF_Excel
        PDF_DOC_Excel
        TodasTurmas
        Sombreado
        NomeAlunoAbreviado
        FormatoNomeAluno
        DataAvaliacaoModuloVocacional
        Observacoes
        Mes
        Mes2
        DisciplinasDocenteAEC
        DataInicio_DataFim_Mes
        ComFaltas
        TodasDisciplinas
        TodasDisciplinasDoAluno
        ComAnulacoes
        MostraLinhas
        DiaCalculoIdade
        AutorizacaoSaida
        ContagemFaltas
        Moral
        NEE
        ComFaltasRecuperadas
        ComGrelha
        ComParametros
        DisciplinasEB135D
        Escola
        ComAcoesDisciplinares
        ComRubrica
        ComAssinaturaDirectorCurso
        ComAssinaturaDirector
        ComFJFI
        ModulosComNotas
        EscolhePerfis
        ComCabecalho
        Ase
        ComSabado
        VariasEscolas
        ComAvaliacoesGlobais
        CargaModulosDisciplinas
        ComFaltasApoio
        ComFaltasAtividadesNaoLetivas
        DisciplinasComNota
        ComModulosDeOutrosAnos
        NotaMerito
        ApenasModulosComNotas
        ImpressaoContinua
        ApenasSumariosComFaltaProfessor
        MomentosReunioes
        ElementosReunioes
        AgrupaPorEscola
        NumeroAluno
        ApenasDadosDoAlunoEEncEdc
        TodasDisciplinasModulos
        TodosModulos
        MostrarIdade
        MostraProcesso
        MostraGrausComportamento
        GrausDeComportamento
        GrausDeComportamentoProfissional
        Salas
        Vista
        RegistoEmBranco
        RegistoEmBrancoComDisciplinas
        ComObservacoesMatricula
        ComHorario
        EscolheGrupoAlunos
        EscolheGrupoAlunosIntervaloProcessos
        ComEnsinoArticulado
        ImpressaoSemDados
        QuestionariosPaginaSeguinte
        AgruparPorAnoEscolar
        AgruparPorIdade
        ComTurnos
        ImprimirDoMesmoGrupo
        MostraDataImpressao
        MostraFaltas
        OpcaoDeNotas
        ComFoto
        OrdenaNomeProcessoNumero
        OrdenaNomeProcesso
        ImprimeNivelAno
        ComMorada
        Alinea
        CursosAluno
        QuestionarioRMAT
        Grafico
        ExcelSepararPorNivelEnsino
        HorasMinimasParaSubsidioAlimentacao
        Vacinas
        InfoMsg
        ComboGenerica
        EscolheTurmas
        DataPlanoTurma
        FolhaEmBrancoSeparar
        MostraAECs
        ComUFCD
        ComECTPAF
        DocentesEscolhaMultipla
        ComApoiosECargos
        NivelEnsinoEB012
        ComDigitosCC
        ComDigitosCC_DataValidade
        Periodos
        IncluirExamesExternos
        SimNao
        LegendaFolhaSeparada
        IncluirRegistoParticipacao
        AlunosEscolhaMultipla
        IncluirAssiduidadeECT
        ColunasASENEE
        FotografiaMaximizada
        ApenasFaltasDaTurma
        ModeloWordAPartir2022
        MostraAssinaturas
        MostraLogotipoRodape
        FonteTamanho
        IncluirDadosContactoEE
        IncluirAssiduidadeECTExclusivo
        ComHorasMinimasParaSubsidioAlimentacao
        EpocaApoio
        ''' <summary>
        ''' SetChildren has no entry for this code, so Open filters it out before the dialog is
        ''' built.
        ''' </summary>
        ComAnexos
        DadosEEPreenchidos
        AssinaturaServicosAdministracaoEscolar
        MostraEnquadramento
        MostraConsentimentos
        ListaTempos
        IncluirSintesesDisciplinas
        IncluirSintesesGlobais
        ''' <summary>
        ''' No member from here to the end of the enum has an entry in SetChildren. Passing any of
        ''' them to Open adds nothing to the dialog, just like an unknown code.
        ''' </summary>
        AvaliacaoQualitativa
        CiclosDeEscolaridade
        CiclosDeEscolaridade_Intercalar_Semestre
        DataPeriodo
        Data_PreImpressao_Intercalar
        Data_PreImpressao_Intercalar_Semestres
        EB135_PERIODOS
        EB135_SEMESTRES
        Momento
        MomentoIntercalar
        PeriodoMomento
        PeriodoSemetre
        PeriodoTrimestre
        Semestre
        SemestreIntercalar
        Semestres
        SemestresIntercalares
        SemestresTurmas
    End Enum

    ''' <summary>
    ''' User and IP values given to the LogService constructor each time SaveOptions writes a
    ''' record. Because they are Shared, one pair serves every dialog opened in the process.
    ''' </summary>
    Private Shared pUser, pIP As String

    Private Shared pIsRegistered As Boolean

    ''' <summary>
    ''' Lookup from option code to the Type the dialog receives for it. It starts empty and is
    ''' filled once by SetChildren. It is also the object locked during that fill, so no other code
    ''' should lock on it for unrelated work.
    ''' </summary>
    Private Shared Children As New Dictionary(Of Opcao, Type)()

    ''' <summary>
    ''' Fills Children on first use. The Count check sits inside the lock, so when several threads
    ''' call Open together only the first fills the dictionary. The others wait, then see a full
    ''' dictionary and return. Returning from inside SyncLock still releases the lock.
    ''' Dictionary.Add throws on a repeated key, so each Opcao may be added only once below,
    ''' although several keys may share one Type.
    ''' </summary>
    Private Shared Sub SetChildren()
        SyncLock Children
        If Children.Count > 0 Then Return
        Children.Add(Opcao.InfoMsg, GetType(PreImpressao_InfoMsg))
        Children.Add(Opcao.TextoBoletimRenovacao, GetType(PreImpressao_TextoBoletim_Renovacao))
        Children.Add(Opcao.TituloParaObservacoes, GetType(PreImpressao_TituloCampoObservacoes))
        Children.Add(Opcao.TituloRodapeBoletimRenovacao, GetType(PreImpressao_TextoRodapeBoletim_Renovacao))
        Children.Add(Opcao.AlunosEscolhaMultipla, GetType(PreImpressao_AlunosEscolhaMultipla))
        Children.Add(Opcao.Momentos, GetType(PreImpressao_Momentos))
        Children.Add(Opcao.MomentosIntercalares, GetType(PreImpressao_MomentosIntercalares))
        Children.Add(Opcao.MomentosAnoLetivoIdAno, GetType(PreImpressao_MomentosAnoLetivoIdAno))
        ' Periodo is added before Data. That ordering shows up in the first Open overload, which
        ' sends options in Children's order rather than the caller's.
        Children.Add(Opcao.Periodo, GetType(PreImpressao_Periodo))
        Children.Add(Opcao.ComECTPAF, GetType(PreImpressao_ComECTPAF))
        Children.Add(Opcao.PeriodoOuGlobal, GetType(PreImpressao_PeriodoOuGlobal))
        Children.Add(Opcao.IndicacaoDoPeriodo, GetType(PreImpressao_MostrarIndicacaoPeriodo))
        Children.Add(Opcao.Faltas_NotaExame, GetType(PreImpressao_Faltas_NotaExame))
        Children.Add(Opcao.DataInicio_DataTermo, GetType(PreImpressao_DataInicio_DataTermo))
        Children.Add(Opcao.Data_Hora, GetType(PreImpressao_Data_Hora))
        Children.Add(Opcao.Data, GetType(PreImpressao_Data))
        Children.Add(Opcao.Mes, GetType(PreImpressao_MesAno))
        Children.Add(Opcao.Mes2, GetType(PreImpressao_MesAno2))
        Children.Add(Opcao.DisciplinasDocenteAEC, GetType(PreImpressao_DisciplinasDocenteAEC))
        Children.Add(Opcao.DataInicio_DataFim_Mes, GetType(PreImpressao_DataInicio_DataTermo_Mes))
        Children.Add(Opcao.Estatistica, GetType(PreImpressao_Estatistica))
        Children.Add(Opcao.Estatistica_Mencoes, GetType(PreImpressao_Estatistica_comMencoes))

        Children.Add(Opcao.Alunos4Nivel, GetType(PreImpressao_Alunos4Nivel))
        Children.Add(Opcao.Trancado, GetType(PreImpressao_Trancado))
        Children.Add(Opcao.PDAs, GetType(PreImpressao_PDAs))
        Children.Add(Opcao.Docente, GetType(PreImpressao_Docentes))
        Children.Add(Opcao.DominiosNotas, GetType(PreImpressao_DominiosNotas))

        Children.Add(Opcao.Cargo, GetType(PreImpressao_Cargos))
        Children.Add(Opcao.TodosDocentes, GetType(PreImpressao_TodosDocentes))
        Children.Add(Opcao.TodosAlunos, GetType(PreImpressao_TodosAlunos))
        Children.Add(Opcao.TodasTurmas, GetType(PreImpressao_TodasTurmas))
        Children.Add(Opcao.TodasDisciplinas, GetType(PreImpressao_DisciplinasTodas))
        Children.Add(Opcao.Tempo_Horas, GetType(PreImpressao_Tempo_Horas))
        Children.Add(Opcao.AssinaturaEncEdc, GetType(PreImpressao_AssEncEdc))

        Children.Add(Opcao.TituloBoletimMatricula, GetType(PreImpressao_TituloBoletimOuRenovacaoMatricula))

        Children.Add(Opcao.ApenasDadosDoAlunoEEncEdc, GetType(PreImpressao_ApenasDadosDoAlunoEEncEdc))
        Children.Add(Opcao.MudancaEscola, GetType(PreImpressao_MudancaEscola))
        Children.Add(Opcao.ImpressaoSemDados, GetType(PreImpressao_ImpressaoSemDados))
        Children.Add(Opcao.DadosDoAnoLectivoSeguinte, GetType(PreImpressao_ImprimirAnoSeguinte))

        Children.Add(Opcao.ProsseguirEstudos, GetType(PreImpressao_ProsseguirEstudos))
        Children.Add(Opcao.TipoPontualidade, GetType(PreImpressao_TipoPontualidade))
        Children.Add(Opcao.DisciplicasComManual, GetType(PreImpressao_Manuais))
        Children.Add(Opcao.ComAverbamento, GetType(PreImpressao_Averbamento))
        Children.Add(Opcao.NivelEnsino, GetType(PreImpressao_NivelEnsino))
        Children.Add(Opcao.NivelEnsinoEB012, GetType(PreImpressao_NivelEnsinoEB012))

        Children.Add(Opcao.NiveisEnsinoComDisciplinas, GetType(PreImpressao_NiveisDeEnsinoComNumeroDisciplinas))
        Children.Add(Opcao.ModuloVocacional, GetType(PreImpressao_ModulosVocacionais))

        Children.Add(Opcao.TodasDisciplinasDoAluno, GetType(PreImpressao_TodasDisciplinasDoAluno))
        Children.Add(Opcao.EsconderDadosVazios, GetType(PreImpressao_EsconderRegistosVazios))
        Children.Add(Opcao.TipoFaltas, GetType(PreImpressao_TiposFaltas))
        Children.Add(Opcao.DiaCalculoIdade, GetType(PreImpressao_DiaCalculoIdade))
        Children.Add(Opcao.Sombreado, GetType(PreImpressao_Sombreado))
        Children.Add(Opcao.NomeAlunoAbreviado, GetType(PreImpressao_NomeAbreviado))
        Children.Add(Opcao.FormatoNomeAluno, GetType(PreImpressao_FormatoNomeAluno))
        Children.Add(Opcao.DataAvaliacaoModuloVocacional, GetType(PreImpressao_DatasAvaliacaoModuloVocacional))
        Children.Add(Opcao.Observacoes, GetType(PreImpressao_Observacoes))
        Children.Add(Opcao.ComFaltas, GetType(PreImpressao_ComFaltas))
        Children.Add(Opcao.ApenasFaltasDaTurma, GetType(PreImpressao_ComFaltasApenasDaTurma))
        Children.Add(Opcao.ComAnulacoes, GetType(PreImpressao_ComAnulacoes))

        Children.Add(Opcao.MostraLinhas, GetType(PreImpressao_MostrarLinha))
        Children.Add(Opcao.AutorizacaoSaida, GetType(PreImpressao_AutorizacaoSaida))
        Children.Add(Opcao.ContagemFaltas, GetType(PreImpressao_ContagemFaltas))
        Children.Add(Opcao.Moral, GetType(PreImpressao_Moral))
        Children.Add(Opcao.NEE, GetType(PreImpressao_NEE))

        Children.Add(Opcao.ComFaltasRecuperadas, GetType(PreImpressao_ConsiderarFaltasRecuperadas))

        Children.Add(Opcao.ComGrelha, GetType(PreImpressao_ComGrelha))
        Children.Add(Opcao.ComParametros, GetType(PreImpressao_ComParametros))
        Children.Add(Opcao.DisciplinasEB135D, GetType(PreImpressao_GruposDisciplinas))
        Children.Add(Opcao.Escola, GetType(PreImpressao_Escola))
        Children.Add(Opcao.ComAcoesDisciplinares, GetType(PreImpressao_ObservacoesComAcoesDisciplinares))
        Children.Add(Opcao.ComRubrica, GetType(PreImpressao_ComRubrica))
        Children.Add(Opcao.ComAssinaturaDirectorCurso, GetType(PreImpressao_AssinaturaDirectorCurso))
        Children.Add(Opcao.ComAssinaturaDirector, GetType(PreImpressao_AssinaturaDirector))
        Children.Add(Opcao.ComFJFI, GetType(PreImpressao_FIFJ_FT))
        Children.Add(Opcao.ModulosComNotas, GetType(PreImpressao_ModulosComNotas))
        Children.Add(Opcao.EscolhePerfis, GetType(PreImpressao_Perfis))
        Children.Add(Opcao.ComCabecalho, GetType(PreImpressao_ComCabecalho))
        Children.Add(Opcao.Ase, GetType(PreImpressao_Ase))
        Children.Add(Opcao.ComSabado, GetType(PreImpressao_ComSabado))
        Children.Add(Opcao.VariasEscolas, GetType(PreImpressao_EscolheVariasEscola))
        Children.Add(Opcao.ComAvaliacoesGlobais, GetType(PreImpressao_ComAvaliacoesGlobais))
        Children.Add(Opcao.CargaModulosDisciplinas, GetType(PreImpressao_CargaModulosDisciplinas))


        Children.Add(Opcao.ComFaltasApoio, GetType(PreImpressao_ComFaltasApoio))
        Children.Add(Opcao.ComFaltasAtividadesNaoLetivas, GetType(PreImpressao_ComFaltasAtividadesNaoLetivas))
        Children.Add(Opcao.DisciplinasComNota, GetType(PreImpressao_DisciplinasComNotas))
        Children.Add(Opcao.ComModulosDeOutrosAnos, GetType(PreImpressao_ComModulosDeOutroAno))
        Children.Add(Opcao.NotaMerito, GetType(PreImpressao_NotaDeMerito))
        Children.Add(Opcao.ApenasModulosComNotas, GetType(PreImpressao_ApenasModulosComNotas))
        Children.Add(Opcao.ImpressaoContinua, GetType(PreImpressao_ImpressaoContinua))
        Children.Add(Opcao.ApenasSumariosComFaltaProfessor, GetType(PreImpressao_SoFaltas))
        Children.Add(Opcao.MomentosReunioes, GetType(PreImpressao_EscolheMomentoDeReuniao))
        Children.Add(Opcao.ElementosReunioes, GetType(PreImpressao_ElementosReuniao))
        Children.Add(Opcao.AgrupaPorEscola, GetType(PreImpressao_AgrupaPorEscola))
        Children.Add(Opcao.NumeroAluno, GetType(PreImpressao_NumeroAluno))
        Children.Add(Opcao.TodasDisciplinasModulos, GetType(PreImpressao_TodasDisciplinasEModulos))
        Children.Add(Opcao.TodosModulos, GetType(PreImpressao_TodosModulos))
        Children.Add(Opcao.MostraProcesso, GetType(PreImpressao_ComProcesso))
        Children.Add(Opcao.MostrarIdade, GetType(PreImpressao_ComIdade))
        Children.Add(Opcao.MostraGrausComportamento, GetType(PreImpressao_Comportamento))

        Children.Add(Opcao.GrausDeComportamento, GetType(PreImpressao_GrausDeComportamento))
        Children.Add(Opcao.GrausDeComportamentoProfissional, GetType(PreImpressao_GrausDeComportamentoProfis))
        Children.Add(Opcao.Salas, GetType(PreImpressao_Salas))
        Children.Add(Opcao.Vista, GetType(PreImpressao_Vista))
        Children.Add(Opcao.RegistoEmBranco, GetType(PreImpressao_RegistoEmBranco))
        Children.Add(Opcao.RegistoEmBrancoComDisciplinas, GetType(PreImpressao_RegistoEmBrancoComDisciplinas))
        Children.Add(Opcao.ComObservacoesMatricula, GetType(PreImpressao_ComObservacoesMatriculas))
        Children.Add(Opcao.ComHorario, GetType(PreImpressao_ComHorario))
        Children.Add(Opcao.EscolheGrupoAlunos, GetType(PreImpressao_EscolheAlunos))
        Children.Add(Opcao.EscolheGrupoAlunosIntervaloProcessos, GetType(PreImpressao_EscolheAlunosComIntervalo))

        Children.Add(Opcao.ComEnsinoArticulado, GetType(PreImpressao_ComEnsinoArticulado))
        Children.Add(Opcao.MostraAECs, GetType(PreImpressao_ComAECs))

        Children.Add(Opcao.QuestionariosPaginaSeguinte, GetType(PreImpressao_QuestionariosPaginaSeguinte))
        Children.Add(Opcao.AgruparPorAnoEscolar, GetType(PreImpressao_AgruparPorAnoEscolar))
        Children.Add(Opcao.AgruparPorIdade, GetType(PreImpressao_AgruparPorIdade))
        Children.Add(Opcao.ComTurnos, GetType(PreImpressao_MostrarTurnos))

        Children.Add(Opcao.ImprimirDoMesmoGrupo, GetType(PreImpressao_MesmoGrupo))
        Children.Add(Opcao.MostraDataImpressao, GetType(PreImpressao_MostrarDataImpressao))
        Children.Add(Opcao.MostraFaltas, GetType(PreImpressao_MostrarFaltas))
        Children.Add(Opcao.OpcaoDeNotas, GetType(PreImpressao_OpcaoNota))
        Children.Add(Opcao.ComFoto, GetType(PreImpressao_ComFoto))
        Children.Add(Opcao.OrdenaNomeProcessoNumero, GetType(PreImpressao_OrdenaNomeProcessoNumero))
        Children.Add(Opcao.OrdenaNomeProcesso, GetType(PreImpressao_OrdenaNomeProcesso))
        Children.Add(Opcao.ImprimeNivelAno, GetType(PreImpressao_NivelAno))

        Children.Add(Opcao.ComMorada, GetType(PreImpressao_ComMorada))
        Children.Add(Opcao.Alinea, GetType(PreImpressao_Alineas))

        Children.Add(Opcao.CursosAluno, GetType(PreImpressao_CursosAluno))

        Children.Add(Opcao.QuestionarioRMAT, GetType(PreImpressao_BoletimRMAT))
        Children.Add(Opcao.ExcelSepararPorNivelEnsino, GetType(PreImpressao_ExcelSepararPorNivelEnsino))
        Children.Add(Opcao.HorasMinimasParaSubsidioAlimentacao, GetType(PreImpressao_HorasParaSubsidio))
        Children.Add(Opcao.Vacinas, GetType(PreImpressao_Vacinas))

        Children.Add(Opcao.ComUFCD, GetType(PreImpressao_ComUFCD))
        Children.Add(Opcao.PDF_DOC, GetType(PreImpressao_PDF_DOC))
        Children.Add(Opcao.PDF_Excel, GetType(PreImpressao_PDF_Excel))
        Children.Add(Opcao.PDF_DOC_Excel, GetType(PreImpressao_PDF_DOC_Excel))

        Children.Add(Opcao.ComboGenerica, GetType(PreImpressao_ComboGenerica))
        Children.Add(Opcao.EscolheTurmas, GetType(PreImpressao_EscolherTurmas))
        Children.Add(Opcao.FolhaEmBrancoSeparar, GetType(PreImpressao_FolhaEmBrancoSeparar))
        Children.Add(Opcao.DataPlanoTurma, GetType(PreImpressao_DataPlano))
        Children.Add(Opcao.DatadoHorario, GetType(PreImpressao_DataHorario))
        Children.Add(Opcao.DocentesEscolhaMultipla, GetType(PreImpressao_DocentesEscolhaMultipla))
        Children.Add(Opcao.ComApoiosECargos, GetType(PreImpressao_ComApoiosECargos))

        Children.Add(Opcao.ComDigitosCC_DataValidade, GetType(PreImpressao_DigitosCC_DataValidade))
        Children.Add(Opcao.ComDigitosCC, GetType(PreImpressao_DigitosCC))

        Children.Add(Opcao.Periodos, GetType(PreImpressao_PeriodosVarios))
        Children.Add(Opcao.IncluirExamesExternos, GetType(PreImpressao_IncluirExamesExternos))
        Children.Add(Opcao.SimNao, GetType(PreImpressao_SimNao))
        ' LegendaFolhaSeparada reuses the same type as SimNao, so both codes give the dialog an
        ' identical Type and differ only in their key.
        Children.Add(Opcao.LegendaFolhaSeparada, GetType(PreImpressao_SimNao))
        Children.Add(Opcao.IncluirRegistoParticipacao, GetType(PreImpressao_IncluirRegistoParticipacao))
        Children.Add(Opcao.IncluirAssiduidadeECT, GetType(PreImpressao_ComAssiduidadeECT))
        Children.Add(Opcao.ColunasASENEE, GetType(PreImpressao_ColunasASENEE))
        Children.Add(Opcao.FotografiaMaximizada, GetType(PreImpressao_FotografiaMaximizada))
        Children.Add(Opcao.ModeloWordAPartir2022, GetType(PreImpressao_ModeloWordAPartir2022))
        Children.Add(Opcao.MostraAssinaturas, GetType(PreImpressao_MostraAssinaturas))
        Children.Add(Opcao.MostraLogotipoRodape, GetType(PreImpressao_MostraLogotipoRodape))
        Children.Add(Opcao.FonteTamanho, GetType(PreImpressao_FonteTamanho))
        Children.Add(Opcao.IncluirDadosContactoEE, GetType(PreImpressao_DadosContactoEE))
        Children.Add(Opcao.IncluirAssiduidadeECTExclusivo, GetType(PreImpressao_ComAssiduidadeECTExclusivo))

        Children.Add(Opcao.ComHorasMinimasParaSubsidioAlimentacao, GetType(PreImpressao_ComHorasMinimasParaSubAlimentacao))
        Children.Add(Opcao.EpocaApoio, GetType(PreImpressao_EpocaApoio))
        Children.Add(Opcao.DadosEEPreenchidos, GetType(PreImpressao_EEPrePreenchido))

        Children.Add(Opcao.AssinaturaServicosAdministracaoEscolar, GetType(PreImpressao_AssinaturaServicosAdministracaoEscolar))
        Children.Add(Opcao.MostraEnquadramento, GetType(PreImpressao_MostraEnquadramento))
        Children.Add(Opcao.MostraConsentimentos, GetType(PreImpressao_MostraConsentimentos))
        Children.Add(Opcao.ListaTempos, GetType(PreImpressao_ListaTempos))
        ' Two more codes reuse PreImpressao_SimNao, making four codes in all that share that one
        ' type.
        Children.Add(Opcao.IncluirSintesesDisciplinas, GetType(PreImpressao_SimNao))
        Children.Add(Opcao.IncluirSintesesGlobais, GetType(PreImpressao_SimNao))
        End SyncLock
    End Sub

    ''' <summary>
    ''' Shows the dialog for a plain list of codes, none of which carries arguments. The query walks
    ''' Children and keeps each key found in options. As a result, the dialog gets options in
    ''' Children's enumeration order, a code listed twice gives one entry, and an unmapped code is
    ''' dropped. For example, Open(a, Opcao.Data, Opcao.Periodo, Opcao.Data) yields one pair for
    ''' Periodo followed by one for Data, because Periodo was added first and nothing is ever
    ''' removed.
    ''' </summary>
    Public Shared Sub Open(action As Action(Of PrePrintDTO), ParamArray options As Opcao())
        ' Children must be filled before the Where below reads it. On every later call this
        ' returns at once.
        SetChildren()

        ' The LINQ query is deferred, so it runs only when jsOptions is enumerated.
        ' options.Contains is then a linear scan repeated for each Children entry.
        Dim validOptions = Children.Where(Function(x) options.Contains(x.Key))
        ' Nothing as the second item means this overload gives every option's type an empty
        ' argument slot. The other overload exists to supply those arguments.
        Dim jsOptions = validOptions.Select(Function(x) System.Tuple.Create(Of Type, Object())(x.Value, Nothing))

        ' Using disposes the dialog as soon as ShowDialog returns, whether or not Printed was
        ' raised.
        Using v As New JEscolhePreImpressaoOpcoes(jsOptions)
            ' Logging runs before the caller's action. SaveOptions catches failures from the log
            ' write itself, so a failed write does not stop the action from receiving the
            ' settings.
            v.Printed = Sub(op)
                            SaveOptions(op)
                            action.Invoke(op)
                        End Sub
            ' Open returns only after the dialog closes.
            v.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Variant where each code carries its own argument array, which is passed to the dialog next
    ''' to the code's Type. It walks options rather than Children, so it keeps the caller's order
    ''' and any repeats, unlike the other overload. For example, (Data, {x}) followed by (Mes,
    ''' Nothing) becomes (GetType(PreImpressao_Data), {x}) followed by
    ''' (GetType(PreImpressao_MesAno), Nothing).
    ''' </summary>
    Public Shared Sub Open(action As Action(Of PrePrintDTO), ParamArray options As Tuple(Of Opcao, Object())())
        SetChildren()

        ' The brackets around Try let the VB keyword serve as a member name. Each code is looked
        ' up with Nothing passed as the second argument, and the pair keeps the caller's argument
        ' array unchanged.
        Dim jsOptions = options.Select(Function(x) System.Tuple.Create(Of Type, Object())(Children.[Try](x.Item1, Nothing), x.Item2))
        ' Drops every pair whose Type is Nothing, so only pairs with a usable Type reach the
        ' dialog. This query is deferred too and runs when the dialog enumerates it.
        Dim validOptions = jsOptions.Where(Function(x) x.Item1 IsNot Nothing)

        Using v As New JEscolhePreImpressaoOpcoes(validOptions)
            ' Same order as the other overload: the settings are logged first, and then the
            ' caller's action runs with the same DTO.
            v.Printed = Sub(op)
                            SaveOptions(op)
                            action.Invoke(op)
                        End Sub
            ' Blocks until the dialog closes; the Using block then disposes it.
            v.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Logs the chosen settings as JSON, but only when the application's GravaPrePrint setting is
    ''' on. The check sits outside the Try, so an exception from reading the setting propagates to
    ''' the Printed callback, and the caller's action for that DTO does not run. Inside the Try, a
    ''' new LogService is built on each call from the shared user and IP values.
    ''' </summary>
    Private Shared Sub SaveOptions(op As PrePrintDTO)
        If Not ApplicationHelper.GetFromApplication().GravaPrePrint Then Return
        Try
            Dim service As New LogService(pUser, pIP)
            ' SerializeObject writes the DTO's public members with Json.NET's default settings.
            ' SetLog gets a fixed identifier string together with that JSON text. The empty Catch
            ' below discards any failure from building the service, serializing or writing, so
            ' printing carries on without a record.
            service.SetLog("2A32F408-22C3-4DA1-B5B4-CF0F00B28F2B", JsonConvert.SerializeObject(op), Nothing, "")
        Catch
        End Try
    End Sub

End Class
