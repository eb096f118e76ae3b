' Builds a per-class statistical report for one evaluation moment, filling a
' RelatorioEstatisticoResult with counts, averages, success rates, per-discipline grade tables,
' attendance, DL54 measures, behaviour and disciplinary lists. A constructor loads or receives a
' WareHouse, and Init derives the shared state once: the grading scale arrays, the moments, the
' class students, the year-level students and the DL54 service. Each BuildReportPeriodo call then
' resolves the period's start and end dates and filters students to those enrolled at the period
' start. Grade-based figures use only the subset that has grades in that period. The private
' helpers read the shared fields but never reassign them, so one instance can build reports for
' several periods.
Imports System.Collections.Generic
Imports System.Linq
Imports DL54
Imports DW
Imports DW.Entities
Imports InovarDal.IdentOrmModel
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.GLOBAL_

Namespace RelatorioEstatisticoTurmaAtas

    ''' <summary>
    ''' Holds the warehouse-derived state for one class and school year; Init must run before any
    ''' report method because every helper reads the fields it fills.
    ''' </summary>
    Public Class RelatorioEstatisticoTurma

#Region " Constants "

        ''' <summary>
        ''' Número máximo de disciplinas a mostrar na tabela de avaliações por disciplina
        ''' </summary>
        Private _maxDisciplinasTabelaAvaliacoes As Integer = 17

#End Region

#Region "Configs"
        ''' <summary>
        ''' When true and discipline names are off, the discipline table is widened so every
        ''' discipline fits in one table instead of splitting into chunks of the maximum.
        ''' </summary>
        Private _tabelaAvaliacoesApenasUmaTabela As Boolean = False
        ''' <summary>
        ''' When true, the per-discipline table gets exactly one column per graded discipline, so
        ''' there are no padding columns and only one table is built.
        ''' </summary>
        Private _tabelaAvaliacoesNomesDisciplinas As Boolean = False
        Private _tabelaAvaliacoesFaltas As Boolean = True 'sempre true, já que faltas estão assim desenhadas
        ''' <summary>
        ''' Init overwrites this value: it is true for every level except years 1 to 4.
        ''' </summary>
        Private _tabelaAvaliacoesMedias As Boolean = True 'não mostrar medias no 1.º ciclo
#End Region
#Region "Variaveis"
        Private _dw As WareHouse
        Private _anoLetivo As Integer

        ''' <summary>
        ''' Grade scale for the level; the flattened arrays below are derived from it in
        ''' SetIntervalosNotas and are used as filters by every grade query.
        ''' </summary>
        Protected Property _intervalosNotas As List(Of InovarServices.ClassesNotas)


        ''' <summary>
        ''' Grades counted as valid in the period: the numeric grades, or the full qualitative scale
        ''' in the first cycle.
        ''' </summary>
        Protected Property _todasNotas As String()
        Protected Property _todasNotasNegativas As String()
        Protected Property _todasNotasPositivas As String()
        Protected Property _todasNotasMerito As String()

        ''' <summary>
        ''' Class students of the configured teaching type, sorted once in Init; the report methods
        ''' filter this list per period.
        ''' </summary>
        Private _alunosTurma As New List(Of Student)
        ''' <summary>
        ''' Students of the whole year level, used to compare the class against the year.
        ''' </summary>
        Private _alunosAno As New List(Of Student)
        Private _idTurma As String

        ''' <summary>
        ''' Not reassigned anywhere in this class, so every warehouse query here uses Geral and Init
        ''' resolves _app to Secundario.
        ''' </summary>
        Private _tipoEnsino As TipoEnsino = TipoEnsino.Geral
        Private _app As AppItem = AppItem.Secundario
        Private _level As LevelEnum
        ''' <summary>
        ''' Start of the first period; attendance counts run from here to the report period's end,
        ''' so they are cumulative.
        ''' </summary>
        Private _inicioPrimeioPeriodo As DateTime
        Private _estatDL54 As DL54_EstatisticaAvaliacaoService
        ''' <summary>
        ''' Evaluation moments (semesters or classic periods) of the class, plus the active one;
        ''' GetDadosPorMomento and GetDl54 produce one column or entry per moment.
        ''' </summary>
        Private _momentos As New MomentosDeAvaliacaoHelper.MomentoWithAtivo
        ''' <summary>
        ''' True when the class has editable behaviour configured; it switches behaviour reporting
        ''' to negative behaviours only.
        ''' </summary>
        Private _turmaTemConfigComportamento As Boolean
        ''' <summary>
        ''' Selects the first column of the discipline table: process number when true, class list
        ''' order otherwise.
        ''' </summary>
        Private _numPautaTurmaProcesso As Boolean
        Private _isPrimeiroCiclo As Boolean = False

#End Region

#Region "Constructor"
        ''' <summary>
        ''' Loads its own warehouse with a fixed set of loader flags and passes Nothing for the DL54
        ''' service, so Init creates one for the class students.
        ''' </summary>
        Public Sub New(anoLetivo As Integer, escolaAcores As Boolean, nif As String, level As LevelEnum, idTurma As Integer, tabelaAvaliacoesNomesDisciplinas As Boolean, tabelaAvaliacoesApenasUmaTabela As Boolean, tabelaAvaliacoesFaltas As Boolean, numPautaTurmaProcesso As Boolean)
            _numPautaTurmaProcesso = numPautaTurmaProcesso
            Dim dwLoader = New DataWareHouseLoader(anoLetivo, escolaAcores, nif, level)
            Dim dw = dwLoader.GetWareHouse(False, False, False, False, True, True, True, True, False)

            Init(anoLetivo, dw, level, idTurma, Nothing, tabelaAvaliacoesNomesDisciplinas, tabelaAvaliacoesApenasUmaTabela, tabelaAvaliacoesFaltas)
        End Sub

        ''' <summary>
        ''' Reuses a warehouse and DL54 service the caller already owns; the table options fall back
        ''' to defaults and _numPautaTurmaProcesso stays False, so rows are numbered by class order.
        ''' </summary>
        Public Sub New(anoLetivo As Integer, dw As WareHouse, level As LevelEnum, idTurma As Integer, estatDL54 As DL54_EstatisticaAvaliacaoService)
            Init(anoLetivo, dw, level, idTurma, estatDL54, False, False, True)
        End Sub

        ''' <summary>
        ''' Order matters: _dw must be set before GetAlunos and DataInicio1Periodo, _isPrimeiroCiclo
        ''' before SetIntervalosNotas and the averages flag, and _alunosTurma before a default DL54
        ''' service is built from its numbers.
        ''' </summary>
        Private Sub Init(anoLetivo As Integer, dw As WareHouse, level As LevelEnum, idTurma As Integer, estatDL54 As DL54_EstatisticaAvaliacaoService, tabelaAvaliacoesNomesDisciplinas As Boolean, tabelaAvaliacoesApenasUmaTabela As Boolean, tabelaAvaliacoesFaltas As Boolean)
            _dw = dw
            _idTurma = idTurma
            _anoLetivo = anoLetivo
            _level = level

            ' Years 1 to 4 form the first cycle: qualitative grades, no averages.
            _isPrimeiroCiclo = {LevelEnum.Y1.ID, LevelEnum.Y2.ID, LevelEnum.Y3.ID, LevelEnum.Y4.ID}.Contains(_level.ID)

            _app = If(_tipoEnsino = TipoEnsino.Geral, AppItem.Secundario, AppItem.ProfissionalGeral)

            _tabelaAvaliacoesApenasUmaTabela = tabelaAvaliacoesApenasUmaTabela
            _tabelaAvaliacoesNomesDisciplinas = tabelaAvaliacoesNomesDisciplinas
            _tabelaAvaliacoesFaltas = tabelaAvaliacoesFaltas
            _tabelaAvaliacoesMedias = Not _isPrimeiroCiclo

            _inicioPrimeioPeriodo = _dw.DataInicio1Periodo()
            _estatDL54 = estatDL54

            SetIntervalosNotas(level)

            ' Moments always come from the Secundario app, whatever _app resolves to.
            _momentos = MomentosDeAvaliacaoHelper.MomentoWithAtivo.CreateFromSemestresOrClassica(idTurma, AppItem.Secundario, _anoLetivo)
            _alunosTurma = GetAlunos()
            ' Sorting here fixes the row order of every student table built later.
            _alunosTurma.SetStudentsSorted(_app, 1)
            _alunosAno = _dw.GetAlunosDoAno(_level)

            If _estatDL54 Is Nothing Then
                ' A default service is scoped to the class students' process numbers.
                _estatDL54 = New DL54_EstatisticaAvaliacaoService(AppItem.Secundario, anoLetivo, _alunosTurma.Select(Function(x) x.Number).ToList(), idTurma, Nothing)
            End If

            _turmaTemConfigComportamento = DadosExtraTurmaFactory.GetService(_app).Exists(Utils.CInteger(_idTurma), IDadosExtraTurmaService.Key.TemComportamentoEditavel)
        End Sub

#End Region

        ''' <summary>
        ''' Reports on the active moment; the moment is passed to GetPeriodoEnum only when the class
        ''' uses semesters, otherwise the classic period alone decides.
        ''' </summary>
        Public Function BuildReportPeriodoAtivo() As RelatorioEstatisticoResult
            Dim periodoClassico = _momentos.MomentoAtivo.PeriodoClassico
            Return BuildReportPeriodo(_momentos.MomentoAtivo, CRViewModelDataWareHousingBase.GetPeriodoEnum(periodoClassico, If(_momentos.IsSemestres, _momentos.MomentoAtivo, Nothing)))
        End Function

        ''' <summary>
        ''' Same resolution as BuildReportPeriodoAtivo, but for any moment, with the semester flag
        ''' given by the caller.
        ''' </summary>
        Public Function BuildReportPeriodo(momento As OrganizacaoPeriodo, isSemestres As Boolean) As RelatorioEstatisticoResult
            Dim periodoClassico = momento.PeriodoClassico
            Return BuildReportPeriodo(momento, CRViewModelDataWareHousingBase.GetPeriodoEnum(periodoClassico, If(isSemestres, momento, Nothing)))
        End Function

        ''' <summary>
        ''' Main builder: resolves the period dates, filters class and year students to those
        ''' enrolled at the period start, then fills each report section in turn. The grade-based
        ''' sections use only the students with grades in the period.
        ''' </summary>
        Public Function BuildReportPeriodo(momento As OrganizacaoPeriodo, periodosConfig As PeriodoEB135) As RelatorioEstatisticoResult
            Dim rep = New RelatorioEstatisticoResult()

            'Globais Turma
            rep.AnoLetivo = _anoLetivo
            rep.Momento = momento
            rep.Momentos = _momentos.momentos
            rep.NomeTurma = _dw.GetNomeTurmaComAno(_idTurma, _tipoEnsino)
            rep.TurmaTemComportamentosConfigurados = _turmaTemConfigComportamento

            ' Start and end of the period in the class's organisation type; they bound the
            ' enrolment filter, behaviours and disciplinary actions.
            Dim dataInicCurso = _dw.DataPeriodoInicio(periodosConfig.Periodo, periodosConfig.TipoOrg)
            Dim dataFimCurso = _dw.DataPeriodoFim(periodosConfig.Periodo, periodosConfig.TipoOrg)

            'Alunos  (tratar como no dashboard deste instrumento) - 
            Dim alunosTurmaInscritosNoInicio = _alunosTurma.InscritosNoInicioPeriodo(dataInicCurso, dataFimCurso).ToList()
            ' Evaluated subset: any grade on the scale in the first cycle, numeric grades
            ' otherwise (see GetAlunosComNotas).
            Dim alunosTurmaInscritosNoInicioComNotas = GetAlunosComNotas(periodosConfig.Periodo, alunosTurmaInscritosNoInicio)
            Dim alunosAnoInscritosNoInicio = _dw.GetAlunosDoAno(_level).InscritosNoInicioPeriodo(dataInicCurso, dataFimCurso).ToList()
            Dim alunosAnoInscritosNoInicioComNotas = GetAlunosComNotas(periodosConfig.Periodo, alunosAnoInscritosNoInicio)

            'Disciplinas
            Dim disciplinasComNotas = alunosTurmaInscritosNoInicio.GetDisciplinasComNotasDistintas(periodosConfig.Periodo, _todasNotas)
            Dim disciplinasArray = disciplinasComNotas.Select(Function(x) x.Nome).ToArray()
            Dim todasDisciplinas = _dw.GetDisciplines(_idTurma, _tipoEnsino).ToArray()

            'Globais datawarehouse: Turma/Cursos
            rep.TotalAlunos = alunosTurmaInscritosNoInicio.CountDistinct()
            ' Students counted as evaluated, so TotalAlunos minus TotalAvaliados gives the
            ' enrolled students without grades.
            rep.TotalAvaliados = alunosTurmaInscritosNoInicioComNotas.CountDistinct()
            rep.TotalSemNegativas = alunosTurmaInscritosNoInicioComNotas.TotalSemNegativas(periodosConfig.Periodo)

            'Globais Medidas: Turma/Cursos
            If Not _isPrimeiroCiclo Then 'Calcula medias apenas para niveis != 1º CEB
                rep.MediaTurma = alunosTurmaInscritosNoInicioComNotas.MediaNotasNumericas(periodosConfig.Periodo)
                rep.MediaDasNegativas = alunosTurmaInscritosNoInicioComNotas.MediaNotasNumericas(periodosConfig.Periodo, _todasNotasNegativas)
            End If
            ' Share of positive grades among all valid grades of evaluated students in the period.
            rep.TaxaSucessoGlobal = alunosTurmaInscritosNoInicioComNotas.PercentagemNotas(periodosConfig.Periodo, _todasNotasPositivas, _todasNotas)

            'As disciplinas em insucesso (taxa de sucesso < X%) 
            Dim taxasSucessoDisciplinasOk = alunosTurmaInscritosNoInicioComNotas.PercentagemComNotasDisciplinasSuperiorA(disciplinasComNotas.ToArray(), periodosConfig.Periodo, 49, _todasNotasNegativas, _todasNotas)
            ' Disciplines returned by the helper when called with threshold 49 and the negative
            ' grades; only the keys (discipline names) are kept.
            rep.DisciplinasInsucesso = taxasSucessoDisciplinasOk.Keys.ToList()

            'Avaliações por disciplina
            rep.DistribuicaoAvaliacoesDisciplina = GetAvaliacoesDisciplina(periodosConfig.Periodo, alunosTurmaInscritosNoInicioComNotas, alunosAnoInscritosNoInicioComNotas, disciplinasComNotas, _numPautaTurmaProcesso)

            'Assiduidade
            GetAssiduidade(rep, alunosTurmaInscritosNoInicio, periodosConfig.Periodo, todasDisciplinas, _inicioPrimeioPeriodo, dataFimCurso)

            'DL54: Avaliação
            GetDl54(rep, momento, _anoLetivo, alunosTurmaInscritosNoInicio)

            'Resultados: Bloco
            rep.DadosPorMomento = GetDadosPorMomento(_alunosTurma)
            rep.AlunosComComportamento = Aluno.FromDW(GetAlunosComComportamentos(alunosTurmaInscritosNoInicio, dataInicCurso, dataFimCurso))
            rep.AlunosComAcoesDisciplinares = Aluno.FromDW(GetAlunosComAcoesDisciplinares(alunosTurmaInscritosNoInicio, dataInicCurso, dataFimCurso))

            '142 - alunos com negativa a LP+MAT em pelo menos um p, pelo menos uma das disciplinas.
            rep.AlunosComNegativa_PT_MAT = GetAlunosComNegativa_PT_MAT(alunosTurmaInscritosNoInicioComNotas, periodosConfig.Periodo, disciplinasArray.ToList(), todasDisciplinas.ToList())

            Return rep
        End Function

#Region "Avaliacoes por disciplina"

        ''' <summary>
        ''' Builds one or more student-by-discipline tables plus a matching totals table for each;
        ''' disciplines are split into fixed-width chunks so a printed table never has more than
        ''' _maxDisciplinasTabelaAvaliacoes discipline columns unless the config widens it.
        ''' </summary>
        Private Function GetAvaliacoesDisciplina(p As PeriodsEnum,
                                                      alunosInscritosComNotas As List(Of Student),
                                                      alunosAnoInscritosComNotas As List(Of Student),
                                                          disciplinas As List(Of Disciplina),
                                                          numPautaTurmaProcesso As Boolean,
                                                          Optional captionAsColumnName As Boolean = True) As DistribuicaoAvaliacoesAlunosResult
            Dim res = New DistribuicaoAvaliacoesAlunosResult()

            ' Class-versus-year descriptive statistics; Turma stays Nothing when the class has no
            ' numeric grades, which later drives temTotais.
            res.TotaisTurmaAno = GetTotaisTurmaAno(p, alunosInscritosComNotas, alunosAnoInscritosComNotas)
            res.TotaisTurmaAnoAsDataTable = GetTotaisTurmaAnoAsDataTable(res.TotaisTurmaAno)

            ' All graded discipline names across every table chunk; the absences column sums over
            ' these, so it shows the same value in every chunk.
            Dim arrayDisciplinas = disciplinas.Select(Function(x) x.Nome).Distinct().ToArray()

            'Se nao houver disciplinas no periodo, cria uma tabela ao menos com os nomes das disciplinas
            Dim numColsDt = If(_tabelaAvaliacoesNomesDisciplinas, disciplinas.Count, If(_tabelaAvaliacoesApenasUmaTabela, Math.Max(disciplinas.Count, _maxDisciplinasTabelaAvaliacoes), _maxDisciplinasTabelaAvaliacoes))

            Dim disciplinasMoral = DW.Utils.NomeDisciplinasMoral().ToArray()
            ' 1- CEB não tem medidas
            Dim numTabelas = If(numColsDt = 0, 1, Math.Ceiling(disciplinas.Count / numColsDt)) 'Calcula quantas tabelas de disciplinas vou precisar
            ' Ceiling of 0 disciplines over 17 columns gives 0; forcing 1 still produces a table
            ' of blank discipline columns.
            If numTabelas = 0 Then numTabelas = 1
            For numTabela = 1 To numTabelas
                Dim data = New List(Of String)()

                'Disciplinas desta tabela
                Dim disciplinasDaTabela = disciplinas.Skip(CInt((numTabela - 1) * numColsDt)).Take(numColsDt)
                Dim nColsDisc = disciplinasDaTabela.Count
                Dim nColsVazio = numColsDt - disciplinasDaTabela.Count

                'Segunda tabela: apenas disciplinas como colunas
                Dim dtDisciplinasUnica = New DataTable()

                'dtDisciplinas
                Dim dtTable = New DataTable()

                'Cabeçalhos dt
                dtTable.Columns.Add("N.º", GetType(String))
                dtTable.Columns.Add("Aluno", GetType(String))

                'Colunas disciplinas
                For i = 1 To numColsDt
                    ' Padding columns keep an empty name; DataTable then generates a unique
                    ' default name, so several blank headers can coexist.
                    Dim id As String = "" 'Nome real na DT. Para poder atribuir colunas com mesmo nome no display ("")
                    Dim siglaDisciplina As String = ""
                    If i <= nColsDisc Then
                        'Coluna disciplina: Dados disciplina
                        id = "NotaDisc" & i
                        siglaDisciplina = disciplinasDaTabela(i - 1).Sigla

                    End If
                    ' By default the discipline abbreviation becomes the column name, so
                    ' abbreviations must be unique within one table chunk or the column add fails.
                    If captionAsColumnName Then id = siglaDisciplina
                    Dim col As DataColumn = dtTable.Columns.Add(id, GetType(String))
                    col.Caption = siglaDisciplina

                    'dtDisciplinas
                    dtDisciplinasUnica.Columns.Add(id, GetType(String))

                Next

                'Colunas: media, media sem emr, numneg
                If _tabelaAvaliacoesMedias Then
                    dtTable.Columns.Add("Media", GetType(String)).Caption = "Média"
                    dtTable.Columns.Add("MediaSemEMR", GetType(String)).Caption = "Média (sem EMR)"
                End If
                dtTable.Columns.Add("NumNegativas", GetType(String)).Caption = "Negativas"
                ' Renames each column whose caption is non-blank to that caption, e.g.
                ' "MediaSemEMR" becomes "Média (sem EMR)"; padding columns have a blank caption
                ' and keep their generated names.
                If captionAsColumnName Then
                    'Se captionAsColumnName: caption=colunaDT
                    For Each dc In dtTable.Columns
                        If Not String.IsNullOrWhiteSpace(dc.Caption) Then dc.ColumnName = dc.Caption
                    Next
                End If

                ' Added after the renaming, so this column keeps the name "Faltas".
                If _tabelaAvaliacoesFaltas Then dtTable.Columns.Add("Faltas", GetType(String))

                'Linhas da tabela: Um aluno por linha
                For Each al In alunosInscritosComNotas
                    Dim datarow As New List(Of String)()

                    ' Boxed to Object so both branches of If share a type.
                    datarow.Add(If(numPautaTurmaProcesso, al.Number, CObj(al.Matricula.Ordem)))
                    datarow.Add(al.Nome)

                    For Each d In disciplinasDaTabela
                        ' FormatNotas turns a zero grade into "--" and passes qualitative grades
                        ' through unchanged.
                        Dim nota = al.GetNotaDisciplina(d.Nome, p, _todasNotas)
                        datarow.Add(FormatNotas(nota))
                    Next

                    'Preencher colunas em branco
                    For c = 1 To nColsVazio
                        datarow.Add("")
                    Next


                    'Cols media e media sem emr
                    If _tabelaAvaliacoesMedias Then
                        Dim media As Double = al.MediaAluno(p)
                        ' Second average is passed the moral-discipline names, matching the "sem
                        ' EMR" column.
                        Dim mediaSemEMR As Double = al.MediaAluno(p, disciplinasMoral)
                        datarow.AddRange(New String() {FormatMedias(media), FormatMedias(mediaSemEMR)})
                    End If


                    ' Number of grades on the negative scale; zero is shown blank by Format.
                    Dim negativas As Integer = al.ContaNotas(p, _todasNotasNegativas)
                    datarow.Add(Me.Format(negativas))


                    If _tabelaAvaliacoesFaltas Then
                        'Col faltas totais
                        Dim faltas = al.ContaFaltasDisciplinas(p, {AbsenceTypeEnum.Justificada, AbsenceTypeEnum.PorJustificar, AbsenceTypeEnum.Injustificada}, arrayDisciplinas, _dw.Year)
                        Dim faltasAsString = If(faltas = 0, "", faltas.ToString())
                        datarow.Add(faltasAsString)
                    End If

                    dtTable.Rows.Add(datarow.ToArray())
                Next
                res.DadosDisciplinas.Add(dtTable)

                ' Colunas: media, media sem emr, neg
                dtDisciplinasUnica.Columns.Add("Media", GetType(String))
                dtDisciplinasUnica.Columns.Add("Media (sem EMR)", GetType(String)) '#106 Media final por disciplina 'Nova coluna desde Fevereiro 2017
                dtDisciplinasUnica.Columns.Add("Neg", GetType(String))

                'Linha - Media turma
                'Linha - Media ano
                'Linha - Desvio
                Dim rowMedia = New List(Of String)()
                Dim rowMediaAno = New List(Of String)()
                Dim rowDesvio = New List(Of String)()
                ' Only this chunk's disciplines get values; padding and overall cells are left
                ' empty because the row array is shorter than the column list.
                For Each disc In disciplinasDaTabela
                    Dim media = DW.StudentExtensions.MediaNotasNumericas(alunosInscritosComNotas, disc.Nome, p)
                    rowMedia.Add(FormatMedias(media))

                    Dim mediaAno = DW.StudentExtensions.MediaNotasNumericas(alunosAnoInscritosComNotas, disc.Nome, p)
                    rowMediaAno.Add(FormatMedias(mediaAno))

                    ' Difference from the year, e.g. 12.5 - 11.0 = 1.5; an exact 0 shows as "--",
                    ' the same as a missing average.
                    Dim desvio = media - mediaAno
                    rowDesvio.Add(FormatMedias(desvio))
                Next
                ' Overall averages go in the "Media" column only when the class had numeric
                ' grades.
                Dim temTotais = res.TotaisTurmaAno.Turma IsNot Nothing
                dtDisciplinasUnica.Rows.Add(rowMedia.ToArray())
                If temTotais Then dtDisciplinasUnica.Rows(0)("Media") = FormatMedias(res.TotaisTurmaAno.Turma.Media)

                dtDisciplinasUnica.Rows.Add(rowMediaAno.ToArray())
                If temTotais Then dtDisciplinasUnica.Rows(1)("Media") = FormatMedias(res.TotaisTurmaAno.Ano.Media)

                dtDisciplinasUnica.Rows.Add(rowDesvio.ToArray())
                If temTotais Then dtDisciplinasUnica.Rows(2)("Media") = FormatMedias(res.TotaisTurmaAno.Desvio)

                res.TotaisDisciplinas.Add(dtDisciplinasUnica)
            Next
            Return res
        End Function

        ''' <summary>
        ''' Builds year and class statistics only when the class has at least one numeric grade in
        ''' the period; otherwise both sides stay Nothing.
        ''' </summary>
        Private Function GetTotaisTurmaAno(p As PeriodsEnum, alunosTurmaInscritosComNotas As List(Of Student), alunosAnoInscritosComNotas As List(Of Student)) As TotaisMediasAnoTurma
            Dim notasTurma = DW.StudentExtensions.GetNotasNumericasToArray(alunosTurmaInscritosComNotas, p)
            Dim notasAno = DW.StudentExtensions.GetNotasNumericasToArray(alunosAnoInscritosComNotas, p)

            Dim totais As TotaisMediasAnoTurma
            If notasTurma.Count > 0 Then
                totais = New TotaisMediasAnoTurma() With {
                    .Ano = New TotaisMedias(alunosAnoInscritosComNotas, p),
                    .Turma = New TotaisMedias(alunosTurmaInscritosComNotas, p)
                }
            Else
                totais = New TotaisMediasAnoTurma()
            End If

            Return totais
        End Function

        ''' <summary>
        ''' Two-column comparison (class, year) of descriptive statistics at one decimal; when
        ''' totals are missing, only the header columns are returned.
        ''' </summary>
        Private Function GetTotaisTurmaAnoAsDataTable(totais As TotaisMediasAnoTurma) As DataTable
            Dim data As New DataTable()

            data.Columns.Add("Descritor", GetType(String))
            data.Columns.Add("Turma", GetType(String))
            data.Columns.Add("Ano", GetType(String))
            If totais IsNot Nothing AndAlso totais.Turma IsNot Nothing Then

                data.Rows.Add("Média", totais.Turma.Media.ToString("0.0"), totais.Ano.Media.ToString("0.0"))
                data.Rows.Add("Moda", totais.Turma.Moda.ToString("0.0"), totais.Ano.Moda.ToString("0.0"))
                data.Rows.Add("Desvio padrão", totais.Turma.Desvio.ToString("0.0"), totais.Ano.Desvio.ToString("0.0"))
                data.Rows.Add("Mínimo", totais.Turma.Minimo.ToString("0.0"), totais.Ano.Minimo.ToString("0.0"))
                data.Rows.Add("1.º quartil", totais.Turma.Quartil1.ToString("0.0"), totais.Ano.Quartil1.ToString("0.0"))
                data.Rows.Add("Mediana", totais.Turma.Mediana.ToString("0.0"), totais.Ano.Mediana.ToString("0.0"))
                data.Rows.Add("3.º quartil", totais.Turma.Quartil3.ToString("0.0"), totais.Ano.Quartil3.ToString("0.0"))
                data.Rows.Add("Máximo", totais.Turma.Maximo.ToString("0.0"), totais.Ano.Maximo.ToString("0.0"))
            End If
            Return data
        End Function

#End Region

#Region "Assiduidade"

        ''' <summary>
        ''' Lists students who reached or passed the per-discipline absence limits of the class for
        ''' the period; only justified and unjustified absences count here, unlike the table's
        ''' absences column.
        ''' </summary>
        Private Sub GetAssiduidade(ByRef rep As RelatorioEstatisticoResult, alunos As List(Of Student), p As PeriodsEnum, disciplinas As String(), inicio As DateTime, fim As DateTime, Optional idsRecuperadas As List(Of Integer) = Nothing)
            Dim typeList = {AbsenceTypeEnum.Justificada, AbsenceTypeEnum.Injustificada}

            ' Aluno totais por periodo
            Dim limitesPorDisc = _dw.GetLimitesFaltasPorDisciplina(_idTurma, p, _tipoEnsino)
            rep.AlunosAssiduidade = AtingiuLimitesFaltasAluno.FromDW(alunos.QueAtingiramUltrapassaramLimitesDeFaltas(limitesPorDisc, typeList, disciplinas, inicio, fim, idsRecuperadas))
        End Sub

#End Region

#Region "DL54"

        ''' <summary>
        ''' Fills two DL54 sections: per-student measure evaluations for this moment, and for
        ''' students with measure categories, their negative counts per moment.
        ''' </summary>
        Private Sub GetDl54(ByRef rep As RelatorioEstatisticoResult, momento As OrganizacaoPeriodo, anoLetivo As Integer, alunos As List(Of Student))

            'All Medidas negativas todas as categorias
            Dim alunosNegativasByTipoMedidas = _estatDL54.GetAlunosComAvaliacaoMedidasByTipo(momento.Id.ToString(), {DL54_AvaliacaoMedidas.PoucoEficazes, DL54_AvaliacaoMedidas.NadaEficazes, DL54_AvaliacaoMedidas.Eficazes}.ToList()).Values

            ' Flattens the three evaluation categories and groups them by process number; a
            ' student in several categories contributes several entries.
            Dim lookupProcessosDL54 = alunosNegativasByTipoMedidas.SelectMany(Function(x) x).ToLookup(Function(x) x.Processo)
            Dim alunosDL54Ano = New List(Of DL54_EstatisticaAlunoDisciplinas)()

            ' Reorder alunos normais(sem comeco do ano) por ordem da pauta, e nao ordem do processo.
            For Each a In alunos
                Dim ordemPauta = If(a.Matricula IsNot Nothing, a.Matricula.Ordem, 0)
                ' A lookup returns an empty sequence for missing keys, so students without
                ' evaluations are skipped and the output follows the sorted class order.
                For Each al In lookupProcessosDL54(a.Number)
                    al.OrdemAluno = ordemPauta

                    alunosDL54Ano.Add(al)
                Next
            Next
            rep.DL54_Avaliacao = alunosDL54Ano

            Dim idsAlunos = alunos.Select(Function(x) x.Id).Distinct().ToList()
            Dim catMedidasDl54 = DL54_EstatisticaService.GetAlunosCategoriaMedidas(anoLetivo, idsAlunos)
            ' ToDictionary needs one entry per student id; a duplicate id would throw.
            Dim dictAlunosMedidas = catMedidasDl54.ToDictionary(Of Integer)(Function(x) x.IdAluno)

            Dim dl54Negativas As New List(Of DL54_MedidasNegativas)()


            For Each a In alunos
                If dictAlunosMedidas.ContainsKey(a.Id) Then
                    Dim medida = dictAlunosMedidas(a.Id)

                    Dim negAluno = New DL54_MedidasNegativas() With {
                        .Aluno = New Aluno(a),
                        .CategoriasMedidas = medida.CategoriasMedidas
                    }

                    For Each m In _momentos.momentos
                        ' -1 marks a moment after the report moment or one without grades.
                        ' Example: when reporting the 2nd period, the 3rd period gets -1.
                        Dim iNegs = -1
                        ' Nullable period; a moment outside classic periods 1 to 3 maps to
                        ' Nothing.
                        Dim p = GetDWPeriodo(m)
                        If m.PeriodoClassico <= momento.PeriodoClassico AndAlso a.TenhoNotas(p) Then
                            iNegs = a.ContaNegativasAluno(p)
                        End If
                        negAluno.TotalNegativasPeriodo(m.DesignacaoCurta) = iNegs
                    Next

                    dl54Negativas.Add(negAluno)
                End If
            Next
            rep.DL54_MedidasNegativas = dl54Negativas
        End Sub

#End Region

#Region "Resultados: Bloco"

#Region "Numero de alunos sem negativas por momento"

        ''' <summary>
        ''' One-row table: the first column holds the label, then one column per moment with the
        ''' number of students enrolled up to that moment's end who have grades but none negative.
        ''' </summary>
        Private Function GetDadosPorMomento(alunos As List(Of Student)) As DataTable
            Dim dt = GetDataTableMomentos(New String() {" "})

            Dim row = dt.Rows.Add("N.º alunos sem negativas")
            ' Starts at 1 because column 0 holds the label.
            Dim c = 1
            For Each m In _momentos.momentos
                Dim p = GetDWPeriodo(m)
                Dim alunosPut = GetAlunosComNotas(p, alunos.InscritosAteFimPeriodo(p, _dw))
                row(c) = alunosPut.SemNotas(p, _todasNotasNegativas).CountDistinct()
                c += 1
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Caller columns come first, then one column per moment.
        ''' </summary>
        Private Function GetDataTableMomentos(ParamArray columns As String()) As DataTable
            Dim dt As New DataTable()
            For Each col In columns
                dt.Columns.Add(col)
            Next
            Me.AddColumnsMomentos(dt)
            Return dt
        End Function

        ''' <summary>
        ''' Column names are the moments' short designations, so these must be distinct.
        ''' </summary>
        Private Sub AddColumnsMomentos(ByRef dt As DataTable)
            For Each m In _momentos.momentos
                dt.Columns.Add(m.DesignacaoCurta)
            Next
        End Sub

        ''' <summary>
        ''' With behaviour configured, only negative behaviours count; otherwise any behaviour
        ''' recorded in the interval.
        ''' </summary>
        Private Function GetAlunosComComportamentos(alunos As List(Of Student), inicio As DateTime, fim As DateTime) As List(Of Student)
            If _turmaTemConfigComportamento Then
                Return alunos.ComComportamentosNegativos(inicio, fim).ToList()
            Else
                Return alunos.ComComportamentos(inicio, fim).ToList()
            End If
        End Function

        Private Function GetAlunosComAcoesDisciplinares(alunos As List(Of Student), inicio As DateTime, fim As DateTime) As List(Of Student)
            Dim idsAlunos = alunos.Select(Function(x) x.Id).Distinct().ToList()
            ' Ids with a disciplinary record in the interval, restricted to the given students.
            Dim idsAlunosComRegistos = New AccoesDisciplinaresService().GetIdsAlunosComRegistosDisciplinaresDataMedida(CInt(_idTurma), _app, idsAlunos, inicio, fim)

            If Not idsAlunosComRegistos.Any Then Return New List(Of Student)
            ' Maps ids back to the sorted class list so the result keeps class order.
            Return _alunosTurma.Where(Function(x) idsAlunosComRegistos.Contains(x.Id)).ToList()
        End Function

        '143 - Alunos com negativa a LP ou MAT em 2 dos 3 p
        Private Function GetAlunosComNegativa_PT_MAT(alunos As List(Of Student), p As PeriodsEnum, disciplinasAvaliadas As List(Of String), todasDisciplinas As List(Of String)) As List(Of AlunoDisciplinas)
            Dim alunoDisciplinas As New List(Of AlunoDisciplinas)()
            ' Resolves which of the graded or class disciplines are Portuguese and Mathematics.
            Dim disciplinasPT_MAT = CRViewModelDataWareHousingTurmaBase.GetDisciplinasPT_MAT(disciplinasAvaliadas, todasDisciplinas)
            ' Filters students with negative grades in the PT/MAT disciplines for the period,
            ' using the 2 argument of ComNotasSimultaneas.
            Dim alunosComEMR = alunos.ComNotasSimultaneas(p, disciplinasPT_MAT.ToArray(), 2, _todasNotasNegativas).ToList()

            For Each a In alunosComEMR
                Dim alunoDisc As New AlunoDisciplinas()
                alunoDisc.Aluno = New Aluno(a)
                'Cmd perguntou sobre a(s) negativas a portugues, basta uma das disciplinas ter negativa
                alunoDisc.Disciplinas = a.DaDisciplinasComNotasPeriodo(p, _todasNotasNegativas).Where(Function(x) Not disciplinasPT_MAT.Contains(x.Nome)).Select(Function(x) x.Sigla).Distinct().ToList()
                alunoDisciplinas.Add(alunoDisc)
            Next
            Return alunoDisciplinas
        End Function

#End Region


#End Region

#Region "GetAlunos"

        ''' <summary>
        ''' Selects warehouse students enrolled in this class with the configured teaching type.
        ''' </summary>
        Private Function GetAlunos() As List(Of Student)
            Dim studentsList As List(Of Student) = _dw.Students.Where(Function(x) x.Matricula.IDClasse = Me._idTurma And x.Matricula.Tipo = _tipoEnsino).ToList()
            Dim svc As New UtilService()
            studentsList.ForEach(Function(a) svc.ReduzNomeEColocaPriLetraMaiuscula(a.Nome))

            Return studentsList

        End Function


        ''' <summary>
        ''' Period filter shared by all report sections: the first cycle accepts any grade on its
        ''' scale, other levels need numeric grades.
        ''' </summary>
        Private Function GetAlunosComNotas(p As PeriodsEnum, alunos As IEnumerable(Of Student)) As List(Of Student)
            'Retorna apenas alunos inscritos (!) nesse periodo
            'E com notas no periodo   (avaliados)
            If _isPrimeiroCiclo Then
                Return alunos.ComNotas(p, _todasNotas).ToList()
            Else
                Return alunos.ComNotasNumericas(p).ToList()
            End If
        End Function

#End Region

        ''' <summary>
        ''' Maps a moment's classic period to the warehouse period enum, e.g. PeriodoClassico 2
        ''' gives Second; any other value gives Nothing.
        ''' </summary>
        Private Function GetDWPeriodo(mom As OrganizacaoPeriodo) As PeriodsEnum?
            Select Case mom.PeriodoClassico
                Case 1
                    Return PeriodsEnum.First
                Case 2
                    Return PeriodsEnum.Second
                Case 3
                    Return PeriodsEnum.Third
                Case Else
                    Return Nothing
            End Select
        End Function


#Region "Helpers"

        ''' <summary>
        ''' Picks the qualitative first-cycle scale, or a numeric correspondence table chosen from
        ''' the level and teaching type.
        ''' </summary>
        Private Sub SetIntervalosNotas(ByVal level As LevelEnum)
            Dim intervalosNotas As List(Of ClassesNotas)
            If _isPrimeiroCiclo Then
                intervalosNotas = ClassesNotas.GetNotasPrimeiroCiclo()
                SetIntervalosNotas(intervalosNotas, False)
            Else
                Dim isEnsSecundario = Not LevelEnum.AnosSecundario.Contains(level) AndAlso Not _tipoEnsino = TipoEnsino.Profissional
                intervalosNotas = DataWareHouseLoader.GetCorrespondenciaNotas(isEnsSecundario)
                SetIntervalosNotas(intervalosNotas, True)
            End If

        End Sub

        ''' <summary>
        ''' Flattens the scale into the filter arrays; only _todasNotas depends on usarNumericas,
        ''' while merit, negative and positive sets always come from the full scale.
        ''' </summary>
        Private Sub SetIntervalosNotas(ByVal intervalosNotas As List(Of ClassesNotas), ByVal usarNumericas As Boolean)
            Me._intervalosNotas = intervalosNotas
            If usarNumericas Then
                Me._todasNotas = ClassesNotas.GetNotasNumericasFlattened(intervalosNotas).ToArray()
            Else
                Me._todasNotas = ClassesNotas.GetNotasFlattened(intervalosNotas).ToArray()
            End If
            Me._todasNotasMerito = ClassesNotas.GetMeritoFlattened(intervalosNotas).ToArray()
            Me._todasNotasNegativas = ClassesNotas.GetNegativasFlattened(intervalosNotas).ToArray()
            Me._todasNotasPositivas = ClassesNotas.GetPositivasFlattened(intervalosNotas).ToArray()
        End Sub

        ''' <summary>
        ''' Averages use two decimals, e.g. 13.456 gives "13.46"; zero, which also stands for "no
        ''' data", gives "--".
        ''' </summary>
        Private Function FormatMedias(value As Double, Optional formatPattern As String = "0.00", Optional zeroReplacer As String = "--") As String
            Return If(value <> 0, value.ToString(formatPattern), zeroReplacer)
        End Function


        ''' <summary>
        ''' Numeric strings are reparsed and printed with the current culture; a non-numeric grade
        ''' is returned as is.
        ''' </summary>
        Private Function FormatNotas(value As String, Optional zeroReplacer As String = "--") As String
            Dim dbl As Double
            If (Double.TryParse(value, dbl)) Then
                Return If(dbl = 0, zeroReplacer, dbl.ToString())
            Else
                Return value
            End If
        End Function

        ''' <summary>
        ''' Integer counts with zero shown as blank, e.g. 0 negatives gives an empty cell.
        ''' </summary>
        Private Function Format(value As Integer, Optional zeroReplacer As String = "") As String
            Return If(value <> 0, value.ToString(), zeroReplacer)
        End Function

#End Region


    End Class


End Namespace
