Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL.ValueObjects
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico.Impressao.EB216
Imports InovarServices.EnsinoBasico.Impressao.EB113
Imports InovarDal.IdentOrmModel

''' <summary>
''' Plain holder for print and export options. Each property reads and writes its backing field with
''' no validation, no cross-field check and no change notification. Any rule between options, such
''' as dates in order, format matching extension, or a flag that needs a list, must be kept by the
''' code that fills or reads an instance. The field initialisers below are what a consumer sees for
''' every option the caller never sets.
''' </summary>
Public Class PrePrintDTO

#Region "Campos"
    ''' <summary>
    ''' Formato and Extensao start as a matching PDF pair but are separate fields. Setting one never
    ''' updates the other, so a caller choosing another DownloadContentType has to set Extensao as
    ''' well to keep them in step.
    ''' </summary>
    Private _Formato As DownloadContentType = DownloadContentType.PDF
    ''' <summary>
    ''' Starts with a leading dot. The setter stores any text as given, including Nothing, an empty
    ''' string or a value without the dot, so whoever reads Extensao gets exactly that text back.
    ''' </summary>
    Private _Extensao As String = ".pdf"

    ''' <summary>
    ''' The Now initialisers run when each instance is constructed and carry the local time of day
    ''' as well as the date. Two instances built moments apart differ, and a comparison meant for
    ''' whole days has to use the Date part. Nothing checks that DataInicio is not after DataTermo.
    ''' </summary>
    Private _DataInicio As DateTime = Now
    ''' <summary>
    ''' A separate call to Now, made after DataInicio's initialiser because field initialisers run
    ''' in declaration order. On an untouched instance the two values can differ by a few ticks, so
    ''' an equality test between them may fail.
    ''' </summary>
    Private _DataTermo As DateTime = Now
    ''' <summary>
    ''' HoraInicioHoraTermo is one of the flags that start True. The others are Trancado,
    ''' ComAverbamentos, NomeAbreviado, MostraFaltasPautas, ComMorada, ExcelSepararPorNivelEnsino,
    ''' ComAECs, ComUFCD, FotografiaMaximizada, ExcelFicheiroUnico, ListaTemposFixo and
    ''' ComHorasMinimasParaSubsidioAlimentacao. Every other Boolean starts False, with or without an
    ''' explicit initialiser. Changing any initialiser changes the result for every caller that
    ''' never sets that option.
    ''' </summary>
    Private _HoraInicioHoraTermo As Boolean = True

    ''' <summary>
    ''' Hora and Docente start as empty strings. Observacoes, TituloParaObservacoes and the other
    ''' text fields stay Nothing until set, so readers of those must handle both Nothing and empty.
    ''' </summary>
    Private _Hora As String = ""
    ''' <summary>
    ''' Another separate call to Now. Date is the same type as DateTime, so Data carries a time of
    ''' day as well. That time is kept apart from the Hora text, which starts empty, and neither
    ''' value is derived from the other.
    ''' </summary>
    Private _Data As Date = Now

    ''' <summary>
    ''' These keys start at 0 until a caller sets them. No setter rejects 0 or negative values.
    ''' </summary>
    Private _PK_Cargo As Integer = 0
    Private _PK_Curso As Integer = 0
    Private _PK_Docente As Integer = 0
    ''' <summary>
    ''' The name text is stored apart from PK_Docente. Setting the key leaves the name unchanged and
    ''' the reverse is also true, so a caller changing one has to set both to keep them matching.
    ''' </summary>
    Private _Docente As String = ""

    ''' <summary>
    ''' Periodo starts at 1, so an instance where no period was chosen still reads as period 1.
    ''' Periodos, by contrast, starts as an empty list.
    ''' </summary>
    Private _Periodo As Integer = 1
    ''' <summary>
    ''' There is no initialiser, so Momento holds its type's default until set. It is not tied to
    ''' Periodo, Momentos or IDMomento, and each of those is read and written on its own.
    ''' </summary>
    Private _Momento As OrganizacaoPeriodo

    ''' <summary>
    ''' Same type as Momento but a separate field. Setting either one leaves the other as it was.
    ''' </summary>
    Private _MomentoIntercalar As OrganizacaoPeriodo

    ''' <summary>
    ''' Periodos and Momentos are created empty with each instance, so reads need no Nothing check
    ''' unless a caller assigns Nothing through the setter.
    ''' </summary>
    Private _Periodos As New List(Of Integer)
    Private _Momentos As New List(Of OrganizacaoPeriodo)
    ''' <summary>
    ''' Starts False. It is kept apart from Periodo and Periodos, so True here neither empties the
    ''' list nor changes the period number.
    ''' </summary>
    Private _PeriodoGlobal As Boolean
    ''' <summary>
    ''' Explicitly False, the same value a Boolean gets without an initialiser. Setting it True does
    ''' not fill or clear the Alunos dictionary, and the flag and the dictionary are read
    ''' independently.
    ''' </summary>
    Private _TodosAlunos As Boolean = False
    ''' <summary>
    ''' Likewise independent of TurmasEscolhidas. True here leaves that list holding whatever it
    ''' held, and an empty list does not turn this flag on.
    ''' </summary>
    Private _TodosTurmas As Boolean = False
    Private _Trancado As Boolean = True
    Private _Estatistica As Boolean = False
    Private _MostraDominio As Boolean = False
    ''' <summary>
    ''' A separate flag from MostraDominio just above. Either can be True while the other is False,
    ''' because neither setter looks at the other field.
    ''' </summary>
    Private _MostraNotaDoDominio As Boolean = False
    ''' <summary>
    ''' Without an initialiser this starts False, exactly like the fields written with "= False"
    ''' above. The two spellings give an identical default, so adding or removing an explicit False
    ''' changes nothing.
    ''' </summary>
    Private _PDAsPreenchidas As Boolean

    Private _AssinaturaEncEdc As Boolean

    Private _MudancaDeEscola As Boolean

    Private _TextoRodaPEBoletimRenovacao As String

    Private _TextoBoletimRenovacao As String

    ''' <summary>
    ''' A Boolean switch, unlike TituloParaObservacoes on the next line, which holds text. The two
    ''' fields are unrelated and neither is set from the other.
    ''' </summary>
    Private _TituloBoletimMatricula As Boolean
    ''' <summary>
    ''' Stored apart from Observacoes and ComObservacoes. A title can be set with no observation
    ''' text, and text can be set with no title or with ComObservacoes False.
    ''' </summary>
    Private _TituloParaObservacoes As String
    Private _MostraAnoLectivoSeguinte As Boolean
    ''' <summary>
    ''' This field has no initialiser and stays Nothing until assigned. The same holds for
    ''' DisciplinaEB135D, PerfisAImprimir, VariasEscolas, OfertaImpressao, NiveisEnsino,
    ''' NiveisEnsinoDisciplinas, SalasSelecionadas and IntervaloNumerosProcesso. Code iterating any
    ''' of them must check for Nothing first, unlike the lists and dictionaries created with New.
    ''' </summary>
    Private _PK_TipoSumarioPontualidade As List(Of Integer)
    Private _ProsseguirEstudos As Boolean

    Private _NotaExame_ClassificacaoFinal As Boolean

    Private _Alunos4Nivel As Boolean

    Private _ImprimirDisciplinasSemManuais As Boolean

    Private _ComAverbamentos As Boolean = True

    Private _SombrearAlternanciaDeLinhas As Boolean
    ''' <summary>
    ''' The getter hands out the stored array itself, so writing to its elements changes this
    ''' instance.
    ''' </summary>
    Private _NiveisEnsino() As NivelEnsino
    ''' <summary>
    ''' Starts at 0 like the key fields above, and no setter rejects 0 or negative values here
    ''' either.
    ''' </summary>
    Private _PK_MatrizModuloVocacional As Integer

    ''' <summary>
    ''' Independent of ImpressaoSemDados and IncluirAlunosSemRegisto further down. All three start
    ''' False and can be set in any combination, since no setter reads another.
    ''' </summary>
    Private _EsconderRegistosVazios As Boolean

    ''' <summary>
    ''' Created empty with each instance, so readers need no Nothing check unless Nothing is
    ''' assigned through the setter.
    ''' </summary>
    Private _TiposFaltas As New List(Of PreImpressao_TiposFaltas.Faltas)

    ''' <summary>
    ''' Independent of SombrearAlternanciaDeLinhas. Both start False and can be True together or
    ''' apart.
    ''' </summary>
    Private _Sombreado As Boolean = False

    ''' <summary>
    ''' Starts True, while FormatoNomeAluno on the next line has no initialiser and holds its type's
    ''' default. The two are stored apart and neither setter reads the other.
    ''' </summary>
    Private _NomeAbreviado As Boolean = True
    Private _FormatoNomeAluno As InovarServices.FormatoNomeAluno
    ''' <summary>
    ''' Starts at DateTime.MinValue, not Now, because it has no initialiser.
    ''' </summary>
    Private _DataAvaliacaoModuloVocacional As Date
    Private _Observacoes As String
    ''' <summary>
    ''' MesNumero and AnoCivilDoMes start at 0, which is neither a month nor a year. They are kept
    ''' apart from MesDesignacao and the Mes flag, and nothing keeps the number, the text and the
    ''' flag consistent.
    ''' </summary>
    Private _MesNumero As Integer
    Private _MesDesignacao As String
    Private _AnoCivilDoMes As Integer

    ''' <summary>
    ''' Starts False. Nothing here ties it to TiposFaltas, ComFaltasApoio or
    ''' ComFaltasAtividadesNaoLetivas, so the list may hold items while this flag reads False.
    ''' </summary>
    Private _ComFaltas As Boolean
    Private _TodasDisciplinasDaTurma As Boolean
    Private _ComAnulacoes As Boolean

    Private _MostraLinhas As Boolean
    ''' <summary>
    ''' Starts at 0 and accepts any Integer. No day or month range is enforced here.
    ''' </summary>
    Private _DiaCalculoIdade As Integer
    ''' <summary>
    ''' Starts False. The six MostraAutorizacaoSaida_ flags that follow are separate fields, and
    ''' switching this one off leaves them as they were, so any of them can read True while this one
    ''' reads False.
    ''' </summary>
    Private _MostraAutorizacaoSaida As Boolean

    ''' <summary>
    ''' Each of these six starts False and is set on its own. None of their setters reads another,
    ''' so several can be True at once.
    ''' </summary>
    Private _MostraAutorizacaoSaida_Livre As Boolean
    Private _MostraAutorizacaoSaida_HoraAlmoco As Boolean
    Private _MostraAutorizacaoSaida_UltimoTempo As Boolean
    Private _MostraAutorizacaoSaida_Acompanhado As Boolean
    Private _MostraAutorizacaoSaida_Furos As Boolean
    Private _MostraAutorizacaoSaida_Intervalos As Boolean

    Private _ContagemFaltasPorCurso As Boolean

    Private _ColunaPF As Boolean

    Private _Moral As Boolean
    Private _NEE As Boolean

    Private _ConsiderarFaltasRecuperadas As Boolean

    Private _ComGrelha As Boolean

    Private _ComParametros As Boolean

    ''' <summary>
    ''' Duplicates are kept and order follows the order of addition. List(Of String).Contains uses
    ''' ordinal, case-sensitive string equality, so "A" and "a" count as different entries.
    ''' </summary>
    Private _DisciplinaEB135D As List(Of String)

    ''' <summary>
    ''' Starts at 0 and is stored apart from VariasEscolas. The key and the list can both be filled
    ''' at once, and nothing decides which one a reader should prefer.
    ''' </summary>
    Private _PK_EscolaAgrupamento As Integer

    Private _ComAcoesDisciplinares As Boolean

    Private _ComRubrica As Boolean

    Private _ComAssinaturaDirectorDeCurso As Boolean

    ''' <summary>
    ''' Kept apart from ComAssinaturaDirectorDeCurso just above. Both start False and both may be
    ''' True.
    ''' </summary>
    Private _ComAssinaturaDirector As Boolean

    Private _ComFJFIEmVezFT As Boolean

    Private _ModulosComNotas As Boolean

    Private _PerfisAImprimir As List(Of String)

    Private _ComCabecalho As Boolean

    Private _Ase As Boolean

    Private _ComSabado As Boolean

    Private _VariasEscolas As List(Of Integer)

    Private _ComAvaliacoesGlobais As Boolean

    Private _CargaModulos As Boolean

    Private _ComFaltasApoio As Boolean

    Private _ComFaltasAtividadesNaoLetivas As Boolean

    Private _SoDisciplinasComNotas As Boolean

    Private _ComAvaliacoesDeOutroAno As Boolean

    ''' <summary>
    ''' Starts at 0.0 and is stored as given, with no bounds.
    ''' </summary>
    Private _NotaMerito As Double

    Private _OfertaImpressao As List(Of Integer)
    ''' <summary>
    ''' Separate from ModulosComNotas and SoDisciplinasComNotas. The three flags start False and
    ''' none of their setters reads the others.
    ''' </summary>
    Private _ApenasModulosComNotas As Boolean
    Private _ImpressaoContinua As Boolean
    Private _ApenasSumariosComFaltaProfessor As Boolean
    Private _ApenasAlunosMatriculados As Boolean

    ''' <summary>
    ''' Starts at 0, unlike Periodo, which starts at 1. The two are separate values, and setting one
    ''' leaves the other unchanged.
    ''' </summary>
    Private _IndicacaoDoPeriodo As Integer

    ''' <summary>
    ''' Starts at 0 and is separate from the Momento object. Assigning a Momento does not fill this
    ''' number, and assigning this number does not change Momento.
    ''' </summary>
    Private _IDMomento As Integer

    ''' <summary>
    ''' Holds its type's default until set. The same applies to NumeroAluno, EscolheAlunos_Tipo and
    ''' EpocaApoio, which are also typed from PreImpressao_ members and have no initialiser.
    ''' </summary>
    Private _Elementos As PreImpressao_ElementosReuniao.ElementosReuniao
    ''' <summary>
    ''' One of several grouping flags, with VistaPorEscola, AgruparPorAnoEscolar and
    ''' AgruparPorIdade. All start False, and nothing stops more than one being True or chooses
    ''' between them.
    ''' </summary>
    Private _AgrupaPorEscola As Boolean

    Private _NumeroAluno As PreImpressao_NumeroAluno.NumeroAluno

    Private _ApenasDadosDoAlunoEEncEdc As Boolean

    Private _TodasDisciplinasEModulos As Boolean
    Private _TodosModulos As Boolean

    ''' <summary>
    ''' Separate from DiaCalculoIdade. That day stays 0 unless it is set, whatever this flag holds.
    ''' </summary>
    Private _ComIdade As Boolean

    Private _ComProcesso As Boolean

    ''' <summary>
    ''' Independent of the GrausDeComportamento list. The list starts empty and this flag starts
    ''' False, and filling the list does not switch the flag on.
    ''' </summary>
    Private _ComGrausComportamento As Boolean
    Private _ComAgregacaoMencoes As Boolean
    ''' <summary>
    ''' Lookups use NivelEnsino's own equality, and each level maps to one Integer. The dictionary
    ''' is unrelated to the NiveisEnsino array, so a level can appear in one and not the other.
    ''' </summary>
    Private _NiveisEnsinoDisciplinas As Dictionary(Of NivelEnsino, Integer)

    ''' <summary>
    ''' Each Integer key holds one text. Add with a key already present throws ArgumentException,
    ''' while assigning through the indexer overwrites the text.
    ''' </summary>
    Private _SalasSelecionadas As Dictionary(Of Integer, String)

    Private _VistaPorEscola As Boolean

    ''' <summary>
    ''' Starts False and is stored apart from DataDoHorario. The date stays at DateTime.MinValue
    ''' unless it is set, even when this flag is True.
    ''' </summary>
    Private _ComHorario As Boolean

    ''' <summary>
    ''' RegistoEmBranco and RegistoEmBrancoComDisciplinas are two independent flags. Either can be
    ''' True without the other, and both start False.
    ''' </summary>
    Private _RegistoEmBranco As Boolean
    Private _RegistoEmBrancoComDisciplinas As Boolean
    ''' <summary>
    ''' Starts at 0 and accepts any Integer, negatives included. It is stored independently of
    ''' RegistoEmBrancoComDisciplinas.
    ''' </summary>
    Private _RegistoEmBrancoComDisciplinasNumeroPaginas As Integer

    ''' <summary>
    ''' Stored apart from ComObservacoes on the next line. Both start False and neither setter reads
    ''' the other.
    ''' </summary>
    Private _ComObservacoesMatricula As Boolean
    Private _ComObservacoes As Boolean

    Private _EscolheAlunos_Tipo As PreImpressao_EscolheAlunos.Tipo
    ''' <summary>
    ''' The Tuple is immutable, so changing the range means assigning a new one. The two ends are
    ''' stored as given: (100, 250) and (250, 100) are both accepted, and nothing orders them.
    ''' </summary>
    Private _IntervaloNumerosProcesso As Tuple(Of Integer, Integer)

    Private _ComEnsinoArticulado As Boolean

    ''' <summary>
    ''' Explicitly False. It has no link to EsconderRegistosVazios or IncluirAlunosSemRegisto, so
    ''' combinations that seem to pull in opposite directions are still stored as given.
    ''' </summary>
    Private _ImpressaoSemDados As Boolean = False

    Private _QuestionariosPaginaSeguinte As Boolean = False

    Private _AgruparPorAnoEscolar As Boolean = False

    Private _AgruparPorIdade As Boolean = False

    Private _ComTurnos As Boolean = False

    Private _ImprimirDocentesDoMesmoGrupo As Boolean = False

    ''' <summary>
    ''' Starts False. It is unrelated to the Data field, which is filled with Now regardless of this
    ''' flag.
    ''' </summary>
    Private _MostraDataImpressao As Boolean

    Private _MostraFaltasPautas As Boolean = True

    Private _ImprimirNotasInternas As Boolean = False

    ''' <summary>
    ''' Starts False while FotografiaMaximizada starts True, so an untouched instance reads ComFoto
    ''' False together with FotografiaMaximizada True.
    ''' </summary>
    Private _ComFoto As Boolean = False

    ''' <summary>
    ''' Two ordering settings of different types are kept side by side here and on the next field.
    ''' Both hold their type's default until set, and nothing here picks which one a reader should
    ''' use.
    ''' </summary>
    Private _OrdenaNomeProcessoNumero As PreImpressao_OrdenaNomeProcessoNumero.TipoOrdenacao

    Private _OrdenaNomeProcesso As PreImpressao_OrdenaNomeProcesso.TipoOrdenacao

    Private _ImprimirNivelAno As Boolean

    Private _ComMorada As Boolean = True

    ''' <summary>
    ''' An identifier held as text and left Nothing until set. It is not parsed or validated, so any
    ''' string, an empty one included, is stored as given.
    ''' </summary>
    Private _IdQuestionarioRMAT As String

    Private _TodasDisciplinasDoAluno As Boolean

    ''' <summary>
    ''' Starts False, while DataInicio and DataTermo already hold Now. The dates are filled even
    ''' when this flag is off, so readers must check the flag, not the dates, to know whether a date
    ''' range was chosen.
    ''' </summary>
    Private _EntreDatas As Boolean

    Private _Mes As Boolean

    Private _Grafico As Boolean

    Private _Alineas As Boolean = False

    ''' <summary>
    ''' Starts True, like ExcelFicheiroUnico, so an untouched instance has both on, while
    ''' ExcelSemFormatacao and ExcelComRodape start False. No Excel flag reads another.
    ''' </summary>
    Private _ExcelSepararPorNivelEnsino As Boolean = True

    Private _ExcelSemFormatacao As Boolean = False

    ''' <summary>
    ''' Together with the True default below, an untouched instance has the minimum switched on at
    ''' 3.0 hours. The Double accepts fractions such as 2.5 and is not range-checked, so 0 or a
    ''' negative value is stored as given.
    ''' </summary>
    Private _HorasMinimasParaSubsidioAlimentacao As Double = 3

    Private _ComHorasMinimasParaSubsidioAlimentacao As Boolean = True

    ''' <summary>
    ''' Nullable, so "no vaccine chosen" is Nothing rather than 0. Readers must test HasValue before
    ''' using Value, which throws InvalidOperationException when empty.
    ''' </summary>
    Private _IdVacina As Integer?

    ''' <summary>
    ''' Keys use the default string comparer, so they are case-sensitive. Values are typed Object
    ''' and must be cast by whoever reads them. Add with an existing key throws ArgumentException,
    ''' while assigning through the indexer replaces the entry.
    ''' </summary>
    Private _SelectedItemComboGenerica As New Dictionary(Of String, Object)

    ''' <summary>
    ''' Created empty with each instance. The setter replaces the whole list reference instead of
    ''' merging into it.
    ''' </summary>
    Private _TurmasEscolhidas As New List(Of DTOTurmas)

    ''' <summary>
    ''' With no initialiser, this and DataDoHorario start at DateTime.MinValue rather than Now like
    ''' DataInicio and DataTermo. Comparing against DateTime.MinValue is the only way to tell that
    ''' they were never set.
    ''' </summary>
    Private _DataPlanoTurma As DateTime

    Private _DataDoHorario As DateTime

    Private _FolhaEmBrancoSeparar As Boolean

    ''' <summary>
    ''' Starts True while DisciplinasDocenteAEC starts as an empty list. The flag does not depend on
    ''' that list having items.
    ''' </summary>
    Private _ComAECs As Boolean = True

    Private _ComUFCD As Boolean = True

    Private _FinalECTPAF As Boolean = False

    ''' <summary>
    ''' Created empty with each instance, and keyed by Integer, so a key holds at most one name. Add
    ''' with a key already present throws ArgumentException.
    ''' </summary>
    Private _Docentes As New Dictionary(Of Integer, String)

    Private _ComApoiosECargos As Boolean = False

    Private _EB012_1CicloSeparado As Boolean = False

    Private _ComDigitosCC As Boolean

    Private _ComDataValidadeDocIdent As Boolean

    Private _IncluirExamesExternos As Boolean

    Private _AssinaturaAluno As Boolean

    Private _IncluirRegistoParticipacao As Boolean

    ''' <summary>
    ''' Same rules as Docentes: created empty, one name per Integer key, and Add with a key already
    ''' present throws ArgumentException.
    ''' </summary>
    Private _Alunos As New Dictionary(Of Integer, String)

    Private _AssinaturaPeloOrgaoGestao As Boolean

    ''' <summary>
    ''' Contains and Remove match items through the element type's Equals. Removing a separately
    ''' built item only finds a match if that type defines value equality.
    ''' </summary>
    Private _DisciplinasDocenteAEC As New List(Of Disciplinas)

    ''' <summary>
    ''' Explicitly False and independent of the Docentes dictionary. True here does not fill the
    ''' dictionary, and a filled dictionary does not set this flag.
    ''' </summary>
    Private _TodosDocentes As Boolean = False

    ''' <summary>
    ''' IncluirAssiduidadeECT and IncluirAssiduidadeECTApenas are separate flags. Nothing prevents
    ''' the Apenas flag from being True while this one is False, or both from being True.
    ''' </summary>
    Private _IncluirAssiduidadeECT As Boolean = False

    Private _IncluirAssiduidadeECTApenas As Boolean = False

    ''' <summary>
    ''' A separate flag from Ase and NEE. Setting those does not change this one, and setting this
    ''' one does not change them.
    ''' </summary>
    Private _ColunasASENEE As Boolean

    Private _FotografiaMaximizada As Boolean = True

    Private _ExcelFicheiroUnico As Boolean = True

    Private _ApenasFaltasDaTurma As Boolean = False

    Private _ModeloWordAPartir2022 As Boolean = False

    ''' <summary>
    ''' Starts False. The individual signature flags (AssinaturaEncEdc, AssinaturaAluno,
    ''' AssinaturaPeloOrgaoGestao, AssinaturaServicosAdministracaoEscolar and the two
    ''' ComAssinaturaDirector flags) are separate fields that this one does not switch on or off.
    ''' </summary>
    Private _MostraAssinaturas As Boolean

    Private _MostraLogotipoRodape As Boolean

    ''' <summary>
    ''' Starts at 0 because it has no initialiser, and it is not range-checked.
    ''' </summary>
    Private _FonteTamanho As Integer

    ''' <summary>
    ''' Starts False while ComMorada starts True, so an untouched instance has one of these switched
    ''' on and the other off. Neither setter reads the other field.
    ''' </summary>
    Private _IncluirDadosContactoEE As Boolean

    Private _ExcelComRodape As Boolean = False

    Private _EpocaApoio As PreImpressao_EpocaApoio.DadosEpoca

    Private _ComAnexos As Boolean

    Private _DadosEEPreenchidos As Boolean = False

    Private _AssinaturaServicosAdministracaoEscolar As Boolean

    ''' <summary>
    ''' Created empty with each instance, like DisciplinasDocenteAEC above.
    ''' </summary>
    Private _GrausDeComportamento As New List(Of Grau)

    Private _MostraEnquadramento As Boolean = False

    Private _MostraConsentimentos As Boolean = False

    Private _IncluirDificuldadeRegistadaNasDificuldades As Boolean

    Private _ComEMR As Boolean

    Private _ComPLNM As Boolean

    Private _IncluirAlunosSemRegisto As Boolean = False

    ''' <summary>
    ''' Separate from FolhaEmBrancoSeparar. Both start False and can be set in any combination.
    ''' </summary>
    Private _LegendaFolhaSeparada As Boolean

    Private _ListaTemposFixo As Boolean = True

    ''' <summary>
    ''' These three Incluir flags start False explicitly. IncluirSintesesDisciplinas and
    ''' IncluirSintesesGlobais are independent, and both may be True.
    ''' </summary>
    Private _IncluirRegistosCiclosAnteriores As Boolean = False

    Private _IncluirSintesesDisciplinas As Boolean = False

    Private _IncluirSintesesGlobais As Boolean = False
#End Region

#Region "Propriedades"

    ''' <summary>
    ''' Setting this leaves Extensao unchanged.
    ''' </summary>
    Public Property Formato() As DownloadContentType
        Get
            ' Equals is not overridden, so two instances holding identical options compare
            ' unequal. Copying an instance means setting every property, and copied collection
            ' properties would then share the same list and dictionary objects.
            Return Me._Formato
        End Get
        Set(ByVal value As DownloadContentType)
            Me._Formato = value
        End Set
    End Property

    Public Property Extensao() As String
        Get
            Return Me._Extensao
        End Get
        Set(ByVal value As String)
            Me._Extensao = value
        End Set
    End Property

    Public Property DataInicio() As DateTime
        Get
            Return Me._DataInicio
        End Get
        Set(ByVal value As DateTime)
            ' Stored as given, with its time of day and DateTime.Kind. DateTime comparisons ignore
            ' Kind, so a UTC value set here is compared with the local Now default of DataTermo by
            ' raw ticks alone.
            Me._DataInicio = value
        End Set
    End Property

    Public Property DataTermo() As DateTime
        Get
            Return Me._DataTermo
        End Get
        Set(ByVal value As DateTime)
            ' Accepts a value earlier than DataInicio. Subtracting DataInicio from it then gives a
            ' negative TimeSpan: a start of 10:00 and an end of 09:00 on the same day yields minus
            ' one hour.
            Me._DataTermo = value
        End Set
    End Property

    Public Property HoraInicioHoraTermo() As Boolean
        Get
            Return Me._HoraInicioHoraTermo
        End Get
        Set(ByVal value As Boolean)
            Me._HoraInicioHoraTermo = value
        End Set
    End Property

    Public Property Hora() As String
        Get
            Return Me._Hora
        End Get
        Set(ByVal value As String)
            ' Accepts Nothing, which replaces the empty-string default. After any set, a reader
            ' can no longer assume the text is not Nothing.
            Me._Hora = value
        End Set
    End Property

    Public Property Data() As Date
        Get
            Return Me._Data
        End Get
        Set(ByVal value As Date)
            Me._Data = value
        End Set
    End Property

    Public Property PK_Cargo() As Integer
        Get
            Return Me._PK_Cargo
        End Get
        Set(ByVal value As Integer)
            Me._PK_Cargo = value
        End Set
    End Property

    Public Property PK_Curso() As Integer
        Get
            Return Me._PK_Curso
        End Get
        Set(ByVal value As Integer)
            Me._PK_Curso = value
        End Set
    End Property

    Public Property PK_Docente() As Integer
        Get
            Return Me._PK_Docente
        End Get
        Set(ByVal value As Integer)
            Me._PK_Docente = value
        End Set
    End Property

    Public Property Docente() As String
        Get
            Return Me._Docente
        End Get
        Set(ByVal value As String)
            Me._Docente = value
        End Set
    End Property

    Public Property Periodo() As Integer
        Get
            Return Me._Periodo
        End Get
        Set(value As Integer)
            ' Any Integer is kept, 0 and negatives included, and the Periodos list is not touched.
            ' Periodo can therefore disagree with the list, for example Periodo 2 while Periodos
            ' holds only 1 and 3.
            Me._Periodo = value
        End Set
    End Property

    Public Property Momento() As OrganizacaoPeriodo
        Get
            Return Me._Momento
        End Get
        Set(value As OrganizacaoPeriodo)
            ' Neither Momentos nor IDMomento is updated here, so the single moment and the list of
            ' moments can name different periods.
            Me._Momento = value
        End Set
    End Property

    Public Property MomentoIntercalar() As OrganizacaoPeriodo
        Get
            Return Me._MomentoIntercalar
        End Get
        Set(value As OrganizacaoPeriodo)
            Me._MomentoIntercalar = value
        End Set
    End Property

    ''' <summary>
    ''' Like every collection property here, the getter returns the stored list itself, and the
    ''' setter keeps the caller's reference without copying. Changes made through either side are
    ''' therefore seen by both. Assigning Nothing is accepted and undoes the empty default.
    ''' </summary>
    Public Property Periodos() As List(Of Integer)
        Get
            Return Me._Periodos
        End Get
        Set(ByVal value As List(Of Integer))
            ' The list does not reject duplicates. Adding 2 twice leaves Count at 2 with both
            ' entries, and the order is whatever order the caller added them in.
            Me._Periodos = value
        End Set
    End Property
    Public Property Momentos() As List(Of OrganizacaoPeriodo)
        Get
            Return Me._Momentos
        End Get
        Set(ByVal value As List(Of OrganizacaoPeriodo))
            Me._Momentos = value
        End Set
    End Property

    Public Property PeriodoGlobal() As Boolean
        Get
            Return Me._PeriodoGlobal
        End Get
        Set(ByVal value As Boolean)
            Me._PeriodoGlobal = value
        End Set
    End Property

    Public Property TodosAlunos() As Boolean
        Get
            Return Me._TodosAlunos
        End Get
        Set(ByVal value As Boolean)
            Me._TodosAlunos = value
        End Set
    End Property

    Public Property TodosTurmas() As Boolean
        Get
            Return Me._TodosTurmas
        End Get
        Set(ByVal value As Boolean)
            Me._TodosTurmas = value
        End Set
    End Property

    Public Property Trancado() As Boolean
        Get
            Return Me._Trancado
        End Get
        Set(ByVal value As Boolean)
            Me._Trancado = value
        End Set
    End Property

    Public Property Estatistica() As Boolean
        Get
            Return Me._Estatistica
        End Get
        Set(ByVal value As Boolean)
            Me._Estatistica = value
        End Set
    End Property

    Public Property MostraDominio() As Boolean
        Get
            Return Me._MostraDominio
        End Get
        Set(ByVal value As Boolean)
            Me._MostraDominio = value
        End Set
    End Property

    Public Property MostraNotaDoDominio() As Boolean
        Get
            Return Me._MostraNotaDoDominio
        End Get
        Set(ByVal value As Boolean)
            Me._MostraNotaDoDominio = value
        End Set
    End Property

    Public Property PDAsPreenchidas() As Boolean
        Get
            Return Me._PDAsPreenchidas
        End Get
        Set(ByVal value As Boolean)
            Me._PDAsPreenchidas = value
        End Set
    End Property

    Public Property AssinaturaEncEdc As Boolean
        Get
            Return Me._AssinaturaEncEdc
        End Get
        Set(ByVal value As Boolean)
            Me._AssinaturaEncEdc = value
        End Set
    End Property

    Public Property MudancaDeEscola As Boolean
        Get
            Return Me._MudancaDeEscola
        End Get
        Set(ByVal value As Boolean)
            Me._MudancaDeEscola = value
        End Set
    End Property

    Public Property TextoRodaPEBoletimRenovacao() As String
        Get
            Return Me._TextoRodaPEBoletimRenovacao
        End Get
        Set(ByVal value As String)
            Me._TextoRodaPEBoletimRenovacao = value
        End Set
    End Property

    Public Property TextoBoletimRenovacao() As String
        Get
            Return Me._TextoBoletimRenovacao
        End Get
        Set(ByVal value As String)
            Me._TextoBoletimRenovacao = value
        End Set
    End Property

    Public Property TituloBoletimMatricula() As Boolean
        Get
            Return Me._TituloBoletimMatricula
        End Get
        Set(ByVal value As Boolean)
            Me._TituloBoletimMatricula = value
        End Set
    End Property

    Public Property TituloParaObservacoes() As String
        Get
            Return Me._TituloParaObservacoes
        End Get
        Set(ByVal value As String)
            Me._TituloParaObservacoes = value
        End Set
    End Property

    Public Property MostraAnoLectivoSeguinte() As Boolean
        Get
            Return Me._MostraAnoLectivoSeguinte
        End Get
        Set(ByVal value As Boolean)
            Me._MostraAnoLectivoSeguinte = value
        End Set
    End Property

    Public Property PK_TipoSumarioPontualidade() As List(Of Integer)
        Get
            Return Me._PK_TipoSumarioPontualidade
        End Get
        Set(ByVal value As List(Of Integer))
            ' Assigning an empty list is not the same as leaving Nothing. A reader that tests for
            ' Nothing sees an empty list as set and goes on to iterate zero items.
            Me._PK_TipoSumarioPontualidade = value
        End Set
    End Property

    Public Property ProsseguirEstudos() As Boolean
        Get
            Return Me._ProsseguirEstudos
        End Get
        Set(ByVal value As Boolean)
            Me._ProsseguirEstudos = value
        End Set
    End Property

    Public Property NotaExame_ClassificacaoFinal As Boolean
        Get
            Return Me._NotaExame_ClassificacaoFinal
        End Get
        Set(ByVal value As Boolean)
            Me._NotaExame_ClassificacaoFinal = value
        End Set
    End Property

    Public Property Alunos4Nivel() As Boolean
        Get
            Return Me._Alunos4Nivel
        End Get
        Set(ByVal value As Boolean)
            Me._Alunos4Nivel = value
        End Set
    End Property

    Public Property ImprimirDisciplinasSemManuais As Boolean
        Get
            Return Me._ImprimirDisciplinasSemManuais
        End Get
        Set(ByVal value As Boolean)
            Me._ImprimirDisciplinasSemManuais = value
        End Set
    End Property

    Public Property ComAverbamentos As Boolean
        Get
            Return Me._ComAverbamentos
        End Get
        Set(ByVal value As Boolean)
            Me._ComAverbamentos = value
        End Set
    End Property

    Public Property SombrearAlternanciaDeLinhas() As Boolean
        Get
            Return Me._SombrearAlternanciaDeLinhas
        End Get
        Set(ByVal value As Boolean)
            Me._SombrearAlternanciaDeLinhas = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the caller's array reference, not a copy.
    ''' </summary>
    Public Property NiveisEnsino() As NivelEnsino()
        Get
            Return Me._NiveisEnsino
        End Get
        Set(ByVal value As NivelEnsino())
            Me._NiveisEnsino = value
        End Set
    End Property

    Public Property PK_MatrizModuloVocacional() As Integer
        Get
            Return Me._PK_MatrizModuloVocacional
        End Get
        Set(ByVal value As Integer)
            Me._PK_MatrizModuloVocacional = value
        End Set
    End Property

    Public Property EsconderRegistosVazios() As Boolean
        Get
            Return Me._EsconderRegistosVazios
        End Get
        Set(ByVal value As Boolean)
            Me._EsconderRegistosVazios = value
        End Set
    End Property

    Public Property TiposFaltas() As List(Of PreImpressao_TiposFaltas.Faltas)
        Get
            Return Me._TiposFaltas
        End Get
        Set(ByVal value As List(Of PreImpressao_TiposFaltas.Faltas))
            Me._TiposFaltas = value
        End Set
    End Property

    Public Property Sombreado() As Boolean
        Get
            Return Me._Sombreado
        End Get
        Set(ByVal value As Boolean)
            Me._Sombreado = value
        End Set
    End Property

    Public Property NomeAbreviado() As Boolean
        Get
            Return Me._NomeAbreviado
        End Get
        Set(ByVal value As Boolean)
            Me._NomeAbreviado = value
        End Set
    End Property

    Public Property FormatoNomeAluno() As InovarServices.FormatoNomeAluno
        Get
            Return Me._FormatoNomeAluno
        End Get
        Set(ByVal value As InovarServices.FormatoNomeAluno)
            Me._FormatoNomeAluno = value
        End Set
    End Property

    Public Property DataAvaliacaoModuloVocacional() As Date
        Get
            Return Me._DataAvaliacaoModuloVocacional
        End Get
        Set(ByVal value As Date)
            Me._DataAvaliacaoModuloVocacional = value
        End Set
    End Property

    Public Property Observacoes() As String
        Get
            Return Me._Observacoes
        End Get
        Set(ByVal value As String)
            Me._Observacoes = value
        End Set
    End Property

    Public Property MesNumero() As Integer
        Get
            Return Me._MesNumero
        End Get
        Set(ByVal value As Integer)
            ' Values such as 13 or -1 are stored unchanged. New DateTime(AnoCivilDoMes, MesNumero,
            ' 1) throws ArgumentOutOfRangeException whenever either value is out of range, and
            ' that includes the 0 defaults.
            Me._MesNumero = value
        End Set
    End Property

    Public Property MesDesignacao() As String
        Get
            Return Me._MesDesignacao
        End Get
        Set(ByVal value As String)
            Me._MesDesignacao = value
        End Set
    End Property

    Public Property AnoCivilDoMes As Integer
        Get
            Return Me._AnoCivilDoMes
        End Get
        Set(ByVal value As Integer)
            Me._AnoCivilDoMes = value
        End Set
    End Property

    Public Property ComFaltas() As Boolean
        Get
            Return Me._ComFaltas
        End Get
        Set(ByVal value As Boolean)
            Me._ComFaltas = value
        End Set
    End Property

    Public Property TodasDisciplinasDaTurma() As Boolean
        Get
            Return Me._TodasDisciplinasDaTurma
        End Get
        Set(ByVal value As Boolean)
            Me._TodasDisciplinasDaTurma = value
        End Set
    End Property

    Public Property ComAnulacoes() As Boolean
        Get
            Return Me._ComAnulacoes
        End Get
        Set(ByVal value As Boolean)
            Me._ComAnulacoes = value
        End Set
    End Property

    Public Property MostraLinhas() As Boolean
        Get
            Return Me._MostraLinhas
        End Get
        Set(ByVal value As Boolean)
            Me._MostraLinhas = value
        End Set
    End Property

    Public Property DiaCalculoIdade() As Integer
        Get
            Return Me._DiaCalculoIdade
        End Get
        Set(ByVal value As Integer)
            Me._DiaCalculoIdade = value
        End Set
    End Property

    Public Property MostraAutorizacaoSaida() As Boolean
        Get
            Return Me._MostraAutorizacaoSaida
        End Get
        Set(ByVal value As Boolean)
            Me._MostraAutorizacaoSaida = value
        End Set
    End Property

    Public Property MostraAutorizacaoSaida_Livre() As Boolean
        Get
            Return Me._MostraAutorizacaoSaida_Livre
        End Get
        Set(ByVal value As Boolean)
            Me._MostraAutorizacaoSaida_Livre = value
        End Set
    End Property

    Public Property MostraAutorizacaoSaida_HoraAlmoco() As Boolean
        Get
            Return Me._MostraAutorizacaoSaida_HoraAlmoco
        End Get
        Set(ByVal value As Boolean)
            Me._MostraAutorizacaoSaida_HoraAlmoco = value
        End Set
    End Property

    Public Property MostraAutorizacaoSaida_UltimoTempo() As Boolean
        Get
            Return Me._MostraAutorizacaoSaida_UltimoTempo
        End Get
        Set(ByVal value As Boolean)
            Me._MostraAutorizacaoSaida_UltimoTempo = value
        End Set
    End Property

    Public Property MostraAutorizacaoSaida_Acompanhado() As Boolean
        Get
            Return Me._MostraAutorizacaoSaida_Acompanhado
        End Get
        Set(ByVal value As Boolean)
            Me._MostraAutorizacaoSaida_Acompanhado = value
        End Set
    End Property

    Public Property MostraAutorizacaoSaida_Furos() As Boolean
        Get
            Return Me._MostraAutorizacaoSaida_Furos
        End Get
        Set(ByVal value As Boolean)
            Me._MostraAutorizacaoSaida_Furos = value
        End Set
    End Property

    Public Property MostraAutorizacaoSaida_Intervalos() As Boolean
        Get
            Return Me._MostraAutorizacaoSaida_Intervalos
        End Get
        Set(ByVal value As Boolean)
            Me._MostraAutorizacaoSaida_Intervalos = value
        End Set
    End Property

    Public Property ContagemFaltasPorCurso() As Boolean
        Get
            Return Me._ContagemFaltasPorCurso
        End Get
        Set(ByVal value As Boolean)
            Me._ContagemFaltasPorCurso = value
        End Set
    End Property

    Public Property ColunaPF() As Boolean
        Get
            Return Me._ColunaPF
        End Get
        Set(ByVal value As Boolean)
            Me._ColunaPF = value
        End Set
    End Property

    Public Property Moral() As Boolean
        Get
            Return Me._Moral
        End Get
        Set(ByVal value As Boolean)
            Me._Moral = value
        End Set
    End Property

    Public Property NEE() As Boolean
        Get
            Return Me._NEE
        End Get
        Set(ByVal value As Boolean)
            Me._NEE = value
        End Set
    End Property

    Public Property ConsiderarFaltasRecuperadas() As Boolean
        Get
            Return Me._ConsiderarFaltasRecuperadas
        End Get
        Set(ByVal value As Boolean)
            Me._ConsiderarFaltasRecuperadas = value
        End Set
    End Property

    Public Property ComGrelha() As Boolean
        Get
            Return Me._ComGrelha
        End Get
        Set(ByVal value As Boolean)
            Me._ComGrelha = value
        End Set
    End Property

    Public Property ComParametros() As Boolean
        Get
            Return Me._ComParametros
        End Get
        Set(ByVal value As Boolean)
            Me._ComParametros = value
        End Set
    End Property

    Public Property DisciplinaEB135D() As List(Of String)
        Get
            Return Me._DisciplinaEB135D
        End Get
        Set(ByVal value As List(Of String))
            Me._DisciplinaEB135D = value
        End Set
    End Property

    Public Property PK_EscolaAgrupamento() As Integer
        Get
            Return Me._PK_EscolaAgrupamento
        End Get
        Set(ByVal value As Integer)
            Me._PK_EscolaAgrupamento = value
        End Set
    End Property

    Public Property ComAcoesDisciplinares() As Boolean
        Get
            Return Me._ComAcoesDisciplinares
        End Get
        Set(ByVal value As Boolean)
            Me._ComAcoesDisciplinares = value
        End Set
    End Property

    Public Property ComRubrica() As Boolean
        Get
            Return Me._ComRubrica
        End Get
        Set(ByVal value As Boolean)
            Me._ComRubrica = value
        End Set
    End Property

    Public Property ComAssinaturaDirectorDeCurso() As Boolean
        Get
            Return Me._ComAssinaturaDirectorDeCurso
        End Get
        Set(ByVal value As Boolean)
            Me._ComAssinaturaDirectorDeCurso = value
        End Set
    End Property

    Public Property ComAssinaturaDirector() As Boolean
        Get
            Return Me._ComAssinaturaDirector
        End Get
        Set(ByVal value As Boolean)
            Me._ComAssinaturaDirector = value
        End Set
    End Property

    Public Property ComFJFIEmVezFT() As Boolean
        Get
            Return Me._ComFJFIEmVezFT
        End Get
        Set(ByVal value As Boolean)
            Me._ComFJFIEmVezFT = value
        End Set
    End Property

    Public Property ModulosComNotas() As Boolean
        Get
            Return Me._ModulosComNotas
        End Get
        Set(ByVal value As Boolean)
            Me._ModulosComNotas = value
        End Set
    End Property

    Public Property PerfisAImprimir() As List(Of String)
        Get
            Return Me._PerfisAImprimir
        End Get
        Set(ByVal value As List(Of String))
            Me._PerfisAImprimir = value
        End Set
    End Property

    Public Property ComCabecalho() As Boolean
        Get
            Return Me._ComCabecalho
        End Get
        Set(ByVal value As Boolean)
            Me._ComCabecalho = value
        End Set
    End Property

    Public Property Ase() As Boolean
        Get
            Return Me._Ase
        End Get
        Set(ByVal value As Boolean)
            Me._Ase = value
        End Set
    End Property

    Public Property ComSabado() As Boolean
        Get
            Return Me._ComSabado
        End Get
        Set(ByVal value As Boolean)
            Me._ComSabado = value
        End Set
    End Property

    Public Property VariasEscolas() As List(Of Integer)
        Get
            Return Me._VariasEscolas
        End Get
        Set(ByVal value As List(Of Integer))
            Me._VariasEscolas = value
        End Set
    End Property

    Public Property ComAvaliacoesGlobais() As Boolean
        Get
            Return Me._ComAvaliacoesGlobais
        End Get
        Set(ByVal value As Boolean)
            Me._ComAvaliacoesGlobais = value
        End Set
    End Property

    Public Property CargaModulos() As Boolean
        Get
            Return Me._CargaModulos
        End Get
        Set(ByVal value As Boolean)
            Me._CargaModulos = value
        End Set
    End Property

    Public Property ComFaltasApoio() As Boolean
        Get
            Return Me._ComFaltasApoio
        End Get
        Set(ByVal value As Boolean)
            Me._ComFaltasApoio = value
        End Set
    End Property

    Public Property ComFaltasAtividadesNaoLetivas() As Boolean
        Get
            Return Me._ComFaltasAtividadesNaoLetivas
        End Get
        Set(ByVal value As Boolean)
            Me._ComFaltasAtividadesNaoLetivas = value
        End Set
    End Property

    Public Property SoDisciplinasComNotas() As Boolean
        Get
            Return Me._SoDisciplinasComNotas
        End Get
        Set(ByVal value As Boolean)
            Me._SoDisciplinasComNotas = value
        End Set
    End Property

    Public Property ComAvaliacoesDeOutroAno() As Boolean
        Get
            Return Me._ComAvaliacoesDeOutroAno
        End Get
        Set(ByVal value As Boolean)
            Me._ComAvaliacoesDeOutroAno = value
        End Set
    End Property

    Public Property NotaMerito() As Double
        Get
            Return Me._NotaMerito
        End Get
        Set(ByVal value As Double)
            Me._NotaMerito = value
        End Set
    End Property

    Public Property OfertaImpressao() As List(Of Integer)
        Get
            Return Me._OfertaImpressao
        End Get
        Set(ByVal value As List(Of Integer))
            Me._OfertaImpressao = value
        End Set
    End Property
    Public Property ApenasModulosComNotas() As Boolean
        Get
            Return Me._ApenasModulosComNotas
        End Get
        Set(ByVal value As Boolean)
            Me._ApenasModulosComNotas = value
        End Set
    End Property

    Public Property ImpressaoContinua As Boolean
        Get
            Return Me._ImpressaoContinua
        End Get
        Set(ByVal value As Boolean)
            Me._ImpressaoContinua = value
        End Set
    End Property

    Public Property ApenasSumariosComFaltaProfessor As Boolean
        Get
            Return Me._ApenasSumariosComFaltaProfessor
        End Get
        Set(ByVal value As Boolean)
            Me._ApenasSumariosComFaltaProfessor = value
        End Set
    End Property

    Public Property ApenasAlunosMatriculados As Boolean
        Get
            Return Me._ApenasAlunosMatriculados
        End Get
        Set(ByVal value As Boolean)
            Me._ApenasAlunosMatriculados = value
        End Set
    End Property

    Public Property IndicacaoDoPeriodo() As Integer
        Get
            Return Me._IndicacaoDoPeriodo
        End Get
        Set(ByVal value As Integer)
            Me._IndicacaoDoPeriodo = value
        End Set
    End Property

    Public Property IDMomento() As Integer
        Get
            Return Me._IDMomento
        End Get
        Set(ByVal value As Integer)
            Me._IDMomento = value
        End Set
    End Property

    Public Property Elementos() As PreImpressao_ElementosReuniao.ElementosReuniao
        Get
            Return Me._Elementos
        End Get
        Set(ByVal value As PreImpressao_ElementosReuniao.ElementosReuniao)
            Me._Elementos = value
        End Set
    End Property

    Public Property AgrupaPorEscola() As Boolean
        Get
            Return Me._AgrupaPorEscola
        End Get
        Set(ByVal value As Boolean)
            Me._AgrupaPorEscola = value
        End Set
    End Property

    Public Property NumeroAluno() As PreImpressao_NumeroAluno.NumeroAluno
        Get
            Return Me._NumeroAluno
        End Get
        Set(ByVal value As PreImpressao_NumeroAluno.NumeroAluno)
            Me._NumeroAluno = value
        End Set
    End Property

    Public Property ApenasDadosDoAlunoEEncEdc() As Boolean
        Get
            Return Me._ApenasDadosDoAlunoEEncEdc
        End Get
        Set(ByVal value As Boolean)
            Me._ApenasDadosDoAlunoEEncEdc = value
        End Set
    End Property

    Public Property TodasDisciplinasEModulos() As Boolean
        Get
            Return Me._TodasDisciplinasEModulos
        End Get
        Set(ByVal value As Boolean)
            Me._TodasDisciplinasEModulos = value
        End Set
    End Property

    Public Property TodosModulos() As Boolean
        Get
            Return Me._TodosModulos
        End Get
        Set(ByVal value As Boolean)
            Me._TodosModulos = value
        End Set
    End Property

    Public Property ComIdade() As Boolean
        Get
            Return Me._ComIdade
        End Get
        Set(ByVal value As Boolean)
            Me._ComIdade = value
        End Set
    End Property

    Public Property ComProcesso() As Boolean
        Get
            Return Me._ComProcesso
        End Get
        Set(ByVal value As Boolean)
            Me._ComProcesso = value
        End Set
    End Property

    Public Property ComGrausComportamento() As Boolean
        Get
            Return Me._ComGrausComportamento
        End Get
        Set(ByVal value As Boolean)
            Me._ComGrausComportamento = value
        End Set
    End Property

    Public Property ComAgregacaoMencoes() As Boolean
        Get
            Return Me._ComAgregacaoMencoes
        End Get
        Set(ByVal value As Boolean)
            Me._ComAgregacaoMencoes = value
        End Set
    End Property

    Public Property NiveisEnsinoDisciplinas() As Dictionary(Of NivelEnsino, Integer)
        Get
            Return Me._NiveisEnsinoDisciplinas
        End Get
        Set(ByVal value As Dictionary(Of NivelEnsino, Integer))
            ' Keeps the caller's dictionary reference. Add on a NivelEnsino key already present
            ' throws ArgumentException, while the indexer overwrites the stored Integer.
            Me._NiveisEnsinoDisciplinas = value
        End Set
    End Property

    Public Property SalasSelecionadas() As Dictionary(Of Integer, String)
        Get
            Return Me._SalasSelecionadas
        End Get
        Set(ByVal value As Dictionary(Of Integer, String))
            Me._SalasSelecionadas = value
        End Set
    End Property

    Public Property VistaPorEscola() As Boolean
        Get
            Return Me._VistaPorEscola
        End Get
        Set(ByVal value As Boolean)
            Me._VistaPorEscola = value
        End Set
    End Property

    Public Property ComHorario() As Boolean
        Get
            Return Me._ComHorario
        End Get
        Set(ByVal value As Boolean)
            Me._ComHorario = value
        End Set
    End Property

    Public Property RegistoEmBranco() As Boolean
        Get
            Return Me._RegistoEmBranco
        End Get
        Set(ByVal value As Boolean)
            Me._RegistoEmBranco = value
        End Set
    End Property

    Public Property RegistoEmBrancoComDisciplinas As Boolean
        Get
            Return Me._RegistoEmBrancoComDisciplinas
        End Get
        Set(ByVal value As Boolean)
            Me._RegistoEmBrancoComDisciplinas = value
        End Set
    End Property

    Public Property RegistoEmBrancoComDisciplinasNumeroPaginas() As Integer
        Get
            Return Me._RegistoEmBrancoComDisciplinasNumeroPaginas
        End Get
        Set(ByVal value As Integer)
            Me._RegistoEmBrancoComDisciplinasNumeroPaginas = value
        End Set
    End Property

    Public Property ComObservacoesMatricula() As Boolean
        Get
            Return Me._ComObservacoesMatricula
        End Get
        Set(ByVal value As Boolean)
            Me._ComObservacoesMatricula = value
        End Set
    End Property

    Public Property ComObservacoes() As Boolean
        Get
            Return Me._ComObservacoes
        End Get
        Set(ByVal value As Boolean)
            Me._ComObservacoes = value
        End Set
    End Property

    Public Property EscolheAlunos_Tipo() As PreImpressao_EscolheAlunos.Tipo
        Get
            Return Me._EscolheAlunos_Tipo
        End Get
        Set(ByVal value As PreImpressao_EscolheAlunos.Tipo)
            Me._EscolheAlunos_Tipo = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until set. A consumer must check for Nothing before reading Item1 or Item2.
    ''' </summary>
    Public Property IntervaloNumerosProcesso() As Tuple(Of Integer, Integer)
        Get
            Return Me._IntervaloNumerosProcesso
        End Get
        Set(ByVal value As Tuple(Of Integer, Integer))
            ' A reader testing membership has to order the ends itself. For example, Math.Min and
            ' Math.Max on (250, 100) give 100 and 250, and a process number of 180 then falls
            ' inside the range.
            Me._IntervaloNumerosProcesso = value
        End Set
    End Property

    Public Property ComEnsinoArticulado() As Boolean
        Get
            Return Me._ComEnsinoArticulado
        End Get
        Set(ByVal value As Boolean)
            Me._ComEnsinoArticulado = value
        End Set
    End Property

    Public Property ImpressaoSemDados() As Boolean
        Get
            Return Me._ImpressaoSemDados
        End Get
        Set(ByVal value As Boolean)
            Me._ImpressaoSemDados = value
        End Set
    End Property

    Public Property QuestionariosPaginaSeguinte() As Boolean
        Get
            Return Me._QuestionariosPaginaSeguinte
        End Get
        Set(ByVal value As Boolean)
            Me._QuestionariosPaginaSeguinte = value
        End Set
    End Property

    Public Property AgruparPorAnoEscolar() As Boolean
        Get
            Return Me._AgruparPorAnoEscolar
        End Get
        Set(ByVal value As Boolean)
            Me._AgruparPorAnoEscolar = value
        End Set
    End Property

    Public Property AgruparPorIdade() As Boolean
        Get
            Return Me._AgruparPorIdade
        End Get
        Set(ByVal value As Boolean)
            Me._AgruparPorIdade = value
        End Set
    End Property

    Public Property ComTurnos() As Boolean
        Get
            Return Me._ComTurnos
        End Get
        Set(ByVal value As Boolean)
            Me._ComTurnos = value
        End Set
    End Property

    Public Property ImprimirDocentesDoMesmoGrupo() As Boolean
        Get
            Return Me._ImprimirDocentesDoMesmoGrupo
        End Get
        Set(ByVal value As Boolean)
            Me._ImprimirDocentesDoMesmoGrupo = value
        End Set
    End Property

    Public Property MostraDataImpressao() As Boolean
        Get
            Return Me._MostraDataImpressao
        End Get
        Set(ByVal value As Boolean)
            Me._MostraDataImpressao = value
        End Set
    End Property

    Public Property MostraFaltasPautas() As Boolean
        Get
            Return Me._MostraFaltasPautas
        End Get
        Set(ByVal value As Boolean)
            Me._MostraFaltasPautas = value
        End Set
    End Property

    Public Property ImprimirNotasInternas() As Boolean
        Get
            Return Me._ImprimirNotasInternas
        End Get
        Set(ByVal value As Boolean)
            Me._ImprimirNotasInternas = value
        End Set
    End Property

    Public Property ComFoto() As Boolean
        Get
            Return Me._ComFoto
        End Get
        Set(ByVal value As Boolean)
            Me._ComFoto = value
        End Set
    End Property

    Public Property OrdenaNomeProcessoNumero() As PreImpressao_OrdenaNomeProcessoNumero.TipoOrdenacao
        Get
            Return Me._OrdenaNomeProcessoNumero
        End Get
        Set(ByVal value As PreImpressao_OrdenaNomeProcessoNumero.TipoOrdenacao)
            Me._OrdenaNomeProcessoNumero = value
        End Set
    End Property

    Public Property OrdenaNomeProcesso As PreImpressao_OrdenaNomeProcesso.TipoOrdenacao
        Get
            Return Me._OrdenaNomeProcesso
        End Get
        Set(value As PreImpressao_OrdenaNomeProcesso.TipoOrdenacao)
            Me._OrdenaNomeProcesso = value
        End Set
    End Property

    Public Property ImprimirNivelAno() As Boolean
        Get
            Return Me._ImprimirNivelAno
        End Get
        Set(ByVal value As Boolean)
            Me._ImprimirNivelAno = value
        End Set
    End Property

    Public Property ComMorada() As Boolean
        Get
            Return Me._ComMorada
        End Get
        Set(ByVal value As Boolean)
            Me._ComMorada = value
        End Set
    End Property

    Public Property IdQuestionarioRMAT() As String
        Get
            Return Me._IdQuestionarioRMAT
        End Get
        Set(ByVal value As String)
            Me._IdQuestionarioRMAT = value
        End Set
    End Property

    Public Property TodasDisciplinasDoAluno() As Boolean
        Get
            Return Me._TodasDisciplinasDoAluno
        End Get
        Set(ByVal value As Boolean)
            Me._TodasDisciplinasDoAluno = value
        End Set
    End Property

    Public Property EntreDatas() As Boolean
        Get
            Return Me._EntreDatas
        End Get
        Set(ByVal value As Boolean)
            Me._EntreDatas = value
        End Set
    End Property

    Public Property Mes() As Boolean
        Get
            Return Me._Mes
        End Get
        Set(ByVal value As Boolean)
            Me._Mes = value
        End Set
    End Property

    Public Property Grafico() As Boolean
        Get
            Return Me._Grafico
        End Get
        Set(ByVal value As Boolean)
            Me._Grafico = value
        End Set
    End Property

    Public Property Alineas() As Boolean
        Get
            Return Me._Alineas
        End Get
        Set(ByVal value As Boolean)
            Me._Alineas = value
        End Set
    End Property

    Public Property ExcelSepararPorNivelEnsino() As Boolean
        Get
            Return Me._ExcelSepararPorNivelEnsino
        End Get
        Set(ByVal value As Boolean)
            Me._ExcelSepararPorNivelEnsino = value
        End Set
    End Property

    Public Property ExcelSemFormatacao() As Boolean
        Get
            Return Me._ExcelSemFormatacao
        End Get
        Set(ByVal value As Boolean)
            Me._ExcelSemFormatacao = value
        End Set
    End Property

    Public Property HorasMinimasParaSubsidioAlimentacao() As Double
        Get
            Return Me._HorasMinimasParaSubsidioAlimentacao
        End Get
        Set(ByVal value As Double)
            Me._HorasMinimasParaSubsidioAlimentacao = value
        End Set
    End Property

    Public Property ComHorasMinimasParaSubsidioAlimentacao() As Boolean
        Get
            Return Me._ComHorasMinimasParaSubsidioAlimentacao
        End Get
        Set(ByVal value As Boolean)
            ' Switching this off leaves HorasMinimasParaSubsidioAlimentacao unchanged. Turning it
            ' back on therefore brings back the earlier hours, for example 2.5, rather than 3.
            Me._ComHorasMinimasParaSubsidioAlimentacao = value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts Nothing, which clears any vaccine chosen earlier.
    ''' </summary>
    Public Property IdVacina() As Integer?
        Get
            Return Me._IdVacina
        End Get
        Set(ByVal value As Integer?)
            Me._IdVacina = value
        End Set
    End Property

    ''' <summary>
    ''' The dictionary holds references to its Object values. Copying the dictionary into a new one
    ''' shares those value objects, so changes to a shared value are seen through both dictionaries.
    ''' </summary>
    Public Property SelectedItemComboGenerica() As Dictionary(Of String, Object)
        Get
            Return Me._SelectedItemComboGenerica
        End Get
        Set(ByVal value As Dictionary(Of String, Object))
            ' Accepts Nothing. After that, the default empty dictionary is gone, and any indexer,
            ' TryGetValue or ContainsKey call made through this property throws
            ' NullReferenceException.
            Me._SelectedItemComboGenerica = value
        End Set
    End Property

    Public Property TurmasEscolhidas() As List(Of DTOTurmas)
        Get
            Return Me._TurmasEscolhidas
        End Get
        Set(ByVal value As List(Of DTOTurmas))
            Me._TurmasEscolhidas = value
        End Set
    End Property

    Public Property DataPlanoTurma() As DateTime
        Get
            Return Me._DataPlanoTurma
        End Get
        Set(ByVal value As DateTime)
            Me._DataPlanoTurma = value
        End Set
    End Property

    Public Property DataDoHorario() As DateTime
        Get
            Return Me._DataDoHorario
        End Get
        Set(ByVal value As DateTime)
            Me._DataDoHorario = value
        End Set
    End Property

    Public Property FolhaEmBrancoSeparar() As Boolean
        Get
            Return Me._FolhaEmBrancoSeparar
        End Get
        Set(ByVal value As Boolean)
            Me._FolhaEmBrancoSeparar = value
        End Set
    End Property

    Public Property ComAECs() As Boolean
        Get
            Return Me._ComAECs
        End Get
        Set(ByVal value As Boolean)
            Me._ComAECs = value
        End Set
    End Property

    Public Property ComUFCD() As Boolean
        Get
            Return Me._ComUFCD
        End Get
        Set(ByVal value As Boolean)
            Me._ComUFCD = value
        End Set
    End Property

    Public Property FinalECTPAF() As Boolean
        Get
            Return Me._FinalECTPAF
        End Get
        Set(ByVal value As Boolean)
            Me._FinalECTPAF = value
        End Set
    End Property

    Public Property Docentes() As Dictionary(Of Integer, String)
        Get
            Return Me._Docentes
        End Get
        Set(ByVal value As Dictionary(Of Integer, String))
            Me._Docentes = value
        End Set
    End Property

    Public Property ComApoiosECargos() As Boolean
        Get
            Return Me._ComApoiosECargos
        End Get
        Set(ByVal value As Boolean)
            Me._ComApoiosECargos = value
        End Set
    End Property

    Public Property EB012_1CicloSeparado() As Boolean
        Get
            Return Me._EB012_1CicloSeparado
        End Get
        Set(ByVal value As Boolean)
            Me._EB012_1CicloSeparado = value
        End Set
    End Property

    Public Property ComDigitosCC() As Boolean
        Get
            Return Me._ComDigitosCC
        End Get
        Set(ByVal value As Boolean)
            Me._ComDigitosCC = value
        End Set
    End Property

    Public Property ComDataValidadeDocIdent() As Boolean
        Get
            Return Me._ComDataValidadeDocIdent
        End Get
        Set(ByVal value As Boolean)
            Me._ComDataValidadeDocIdent = value
        End Set
    End Property

    Public Property IncluirExamesExternos() As Boolean
        Get
            Return Me._IncluirExamesExternos
        End Get
        Set(ByVal value As Boolean)
            Me._IncluirExamesExternos = value
        End Set
    End Property

    Public Property AssinaturaAluno() As Boolean
        Get
            Return Me._AssinaturaAluno
        End Get
        Set(ByVal value As Boolean)
            Me._AssinaturaAluno = value
        End Set
    End Property

    Public Property IncluirRegistoParticipacao() As Boolean
        Get
            Return Me._IncluirRegistoParticipacao
        End Get
        Set(ByVal value As Boolean)
            Me._IncluirRegistoParticipacao = value
        End Set
    End Property

    Public Property Alunos() As Dictionary(Of Integer, String)
        Get
            Return Me._Alunos
        End Get
        Set(ByVal value As Dictionary(Of Integer, String))
            Me._Alunos = value
        End Set
    End Property

    Public Property AssinaturaPeloOrgaoGestao() As Boolean
        Get
            Return Me._AssinaturaPeloOrgaoGestao
        End Get
        Set(ByVal value As Boolean)
            Me._AssinaturaPeloOrgaoGestao = value
        End Set
    End Property

    Public Property DisciplinasDocenteAEC() As List(Of Disciplinas)
        Get
            Return Me._DisciplinasDocenteAEC
        End Get
        Set(ByVal value As List(Of Disciplinas))
            Me._DisciplinasDocenteAEC = value
        End Set
    End Property

    Public Property TodosDocentes() As Boolean
        Get
            Return Me._TodosDocentes
        End Get
        Set(ByVal value As Boolean)
            Me._TodosDocentes = value
        End Set
    End Property

    Public Property IncluirAssiduidadeECT() As Boolean
        Get
            Return Me._IncluirAssiduidadeECT
        End Get
        Set(ByVal value As Boolean)
            Me._IncluirAssiduidadeECT = value
        End Set
    End Property

    Public Property IncluirAssiduidadeECTApenas() As Boolean
        Get
            Return Me._IncluirAssiduidadeECTApenas
        End Get
        Set(ByVal value As Boolean)
            Me._IncluirAssiduidadeECTApenas = value
        End Set
    End Property

    Public Property ColunasASENEE() As Boolean
        Get
            Return Me._ColunasASENEE
        End Get
        Set(ByVal value As Boolean)
            Me._ColunasASENEE = value
        End Set
    End Property

    Public Property FotografiaMaximizada() As Boolean
        Get
            Return Me._FotografiaMaximizada
        End Get
        Set(ByVal value As Boolean)
            Me._FotografiaMaximizada = value
        End Set
    End Property

    Public Property ExcelFicheiroUnico() As Boolean
        Get
            Return Me._ExcelFicheiroUnico
        End Get
        Set(ByVal value As Boolean)
            Me._ExcelFicheiroUnico = value
        End Set
    End Property

    Public Property ApenasFaltasDaTurma() As Boolean
        Get
            Return Me._ApenasFaltasDaTurma
        End Get
        Set(ByVal value As Boolean)
            Me._ApenasFaltasDaTurma = value
        End Set
    End Property

    Public Property ModeloWordAPartir2022() As Boolean
        Get
            Return Me._ModeloWordAPartir2022
        End Get
        Set(ByVal value As Boolean)
            Me._ModeloWordAPartir2022 = value
        End Set
    End Property

    Public Property MostraAssinaturas() As Boolean
        Get
            Return Me._MostraAssinaturas
        End Get
        Set(ByVal value As Boolean)
            Me._MostraAssinaturas = value
        End Set
    End Property

    Public Property MostraLogotipoRodape() As Boolean
        Get
            Return Me._MostraLogotipoRodape
        End Get
        Set(ByVal value As Boolean)
            Me._MostraLogotipoRodape = value
        End Set
    End Property

    Public Property FonteTamanho() As Integer
        Get
            Return Me._FonteTamanho
        End Get
        Set(ByVal value As Integer)
            Me._FonteTamanho = value
        End Set
    End Property

    Public Property IncluirDadosContactoEE() As Boolean
        Get
            Return Me._IncluirDadosContactoEE
        End Get
        Set(ByVal value As Boolean)
            Me._IncluirDadosContactoEE = value
        End Set
    End Property

    ''' <summary>
    ''' Separate from MostraLogotipoRodape. Both start False, and setting one has no effect on the
    ''' other.
    ''' </summary>
    Public Property ExcelComRodape() As Boolean
        Get
            Return Me._ExcelComRodape
        End Get
        Set(ByVal value As Boolean)
            Me._ExcelComRodape = value
        End Set
    End Property

    Public Property EpocaApoio() As PreImpressao_EpocaApoio.DadosEpoca
        Get
            Return Me._EpocaApoio
        End Get
        Set(ByVal value As PreImpressao_EpocaApoio.DadosEpoca)
            Me._EpocaApoio = value
        End Set
    End Property

    Public Property ComAnexos() As Boolean
        Get
            Return Me._ComAnexos
        End Get
        Set(ByVal value As Boolean)
            Me._ComAnexos = value
        End Set
    End Property

    Public Property DadosEEPreenchidos() As Boolean
        Get
            Return Me._DadosEEPreenchidos
        End Get
        Set(ByVal value As Boolean)
            Me._DadosEEPreenchidos = value
        End Set
    End Property

    Public Property AssinaturaServicosAdministracaoEscolar() As Boolean
        Get
            Return Me._AssinaturaServicosAdministracaoEscolar
        End Get
        Set(ByVal value As Boolean)
            Me._AssinaturaServicosAdministracaoEscolar = value
        End Set
    End Property

    Public Property GrausDeComportamento() As List(Of Grau)
        Get
            Return Me._GrausDeComportamento
        End Get
        Set(ByVal value As List(Of Grau))
            Me._GrausDeComportamento = value
        End Set
    End Property

    ''' <summary>
    ''' MostraEnquadramento and MostraConsentimentos both start False explicitly, and each is read
    ''' and written on its own.
    ''' </summary>
    Public Property MostraEnquadramento() As Boolean
        Get
            Return Me._MostraEnquadramento
        End Get
        Set(ByVal value As Boolean)
            Me._MostraEnquadramento = value
        End Set
    End Property

    Public Property MostraConsentimentos() As Boolean
        Get
            Return Me._MostraConsentimentos
        End Get
        Set(ByVal value As Boolean)
            Me._MostraConsentimentos = value
        End Set
    End Property

    Public Property IncluirDificuldadeRegistadaNasDificuldades() As Boolean
        Get
            Return Me._IncluirDificuldadeRegistadaNasDificuldades
        End Get
        Set(ByVal value As Boolean)
            Me._IncluirDificuldadeRegistadaNasDificuldades = value
        End Set
    End Property

    Public Property ComEMR() As Boolean
        Get
            Return Me._ComEMR
        End Get
        Set(ByVal value As Boolean)
            Me._ComEMR = value
        End Set
    End Property

    Public Property ComPLNM() As Boolean
        Get
            Return Me._ComPLNM
        End Get
        Set(ByVal value As Boolean)
            Me._ComPLNM = value
        End Set
    End Property

    Public Property IncluirAlunosSemRegisto() As Boolean
        Get
            Return Me._IncluirAlunosSemRegisto
        End Get
        Set(ByVal value As Boolean)
            Me._IncluirAlunosSemRegisto = value
        End Set
    End Property

    Public Property LegendaFolhaSeparada() As Boolean
        Get
            Return Me._LegendaFolhaSeparada
        End Get
        Set(ByVal value As Boolean)
            Me._LegendaFolhaSeparada = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored flag. An untouched instance reads True here, so a caller that
    ''' leaves this property alone gets True.
    ''' </summary>
    Public Property ListaTemposFixo() As Boolean
        Get
            Return Me._ListaTemposFixo
        End Get
        Set(ByVal value As Boolean)
            Me._ListaTemposFixo = value
        End Set
    End Property

    Public Property IncluirRegistosCiclosAnteriores() As Boolean
        Get
            Return Me._IncluirRegistosCiclosAnteriores
        End Get
        Set(ByVal value As Boolean)
            Me._IncluirRegistosCiclosAnteriores = value
        End Set
    End Property

    Public Property IncluirSintesesDisciplinas() As Boolean
        Get
            Return Me._IncluirSintesesDisciplinas
        End Get
        Set(ByVal value As Boolean)
            Me._IncluirSintesesDisciplinas = value
        End Set
    End Property

    Public Property IncluirSintesesGlobais() As Boolean
        Get
            Return Me._IncluirSintesesGlobais
        End Get
        Set(ByVal value As Boolean)
            ' Like every setter in the class, this one only assigns the backing field. It raises
            ' no event and calls nothing else, so no other option changes as a result.
            Me._IncluirSintesesGlobais = value
        End Set
    End Property

#End Region

End Class
