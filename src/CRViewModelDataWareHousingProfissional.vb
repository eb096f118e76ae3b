' Produces the tables, statistics, stacked chart and text alíneas that a class-level report for
' professional courses consumes, working per subject and per module rather than per subject alone.
' Student lists and grade intervals come from the base class. This part adds module-level grade
' distributions, success and failure rates, per-student grade grids split into pages, class and
' year summary statistics, and detail rows for absences, arrears and exclusions. Modules in
' arrears are read once per class through a printing service, cached, and counted as extra
' negatives in several tables. A second cache keeps the evaluated subjects and modules of the last
' class asked for.
Imports DW
Imports InovarMais.Core.SQL
Imports InovarMais.Core.[Shared]
Imports InovarServices
Imports InovarServices.FichaIdentificacaoService
Imports InovarServices.CrystalReportsExtensions
Imports DW.Entities
Imports InovarProfissionalDAL
Imports System.Drawing
Imports InovarMais.Core.Charts
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Statistical
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Extensions.Data


Partial Public Class CRViewModelDataWareHousingProfissional
    Inherits CRViewModelDataWareHousingTurmaBase

    ''' <summary>
    ''' Settings fixed at construction. The first is passed to the absence-limit query, the second
    ''' chooses per-module or per-subject limits in GetLimitesFaltas, and the third decides whether
    ''' GetIdsFaltasRecuperadas returns any ids at all.
    ''' </summary>
    Dim _sumariosPorHoraInicioFim As Boolean
    Dim _limitesFaltasModulo As Boolean
    Dim _faltasRecuperadasContam As Boolean

    ''' <summary>
    ''' Cache for GetModulosAtraso, keyed by the class string exactly as passed, so "12" and " 12"
    ''' would be queried and stored separately. Entries live as long as this instance.
    ''' </summary>
    Private _modulosAtrasoTurma As New Dictionary(Of String, List(Of ModuloEmAtraso))
    ''' <summary>
    ''' One module in arrears for one student. Number holds the process number read from the
    ''' NumProcesso column and Disciplina holds the subject name as the arrears query returns it.
    ''' DoPeriodo marks modules whose summaries were completed inside the report window.
    ''' GetModulosAtraso leaves Modulo empty.
    ''' </summary>
    Private Class ModuloEmAtraso
        Public Property Number As String
        Public Property Disciplina As String
        Public Property DoPeriodo As Boolean
        Public Property CodModulo As String
        Public Property Modulo As String
    End Class


    ''' <summary>
    ''' Loads the professional grade correspondence into the base intervals before any table is
    ''' built. The DAD tables and the chart index intervalosNotas(0) to intervalosNotas(4), so that
    ''' correspondence has to supply at least five ranges.
    ''' </summary>
    Public Sub New(tipoEnsino As TipoEnsino, l As LevelEnum, anoLetivo As Integer, p As PeriodoEB135, escolaAcores As Boolean, nif As String, notaMerito As Double, moral As Boolean, sumariosPorHoraInicioFim As Boolean, limitesFaltasModulo As Boolean, faltasRecuperadasContam As Boolean)
        MyBase.New(tipoEnsino, l, anoLetivo, p, escolaAcores, nif, notaMerito, moral, False)

        Dim intervalos = DataWareHouseLoader.GetCorrespondenciaNotas(False, AppItem.InovarProfissional)
        SetIntervalosNotas(intervalos, True)

        _sumariosPorHoraInicioFim = sumariosPorHoraInicioFim
        _limitesFaltasModulo = limitesFaltasModulo
        _faltasRecuperadasContam = faltasRecuperadasContam

    End Sub


    ''' <summary>
    ''' Strips the course marker from the stored name; for example "12A - Pro" becomes "12A "
    ''' because the space before the marker is kept.
    ''' </summary>
    Public Overrides Function GetNomeTurma(idTurma As Integer, tipoEnsino As TipoEnsino) As String
        Return MyBase.Armazem.GetNomeTurma(idTurma, tipoEnsino).Replace("- Pro", "")
    End Function

    ''' <summary>
    ''' Turns the professional year label into the plain one, for example "10ºP" into "10º".
    ''' </summary>
    Public Overrides Function GetAno() As String
        Return MyBase.Level.NomeReduzido.Replace("ºP", "º")
    End Function

    ''' <summary>
    ''' Builds and caches the arrears list for a class. The printing service returns rows of student
    ''' and subject with up to 17 ModuloAtraso columns, and each non-blank column becomes one entry.
    ''' </summary>
    Private Function GetModulosAtraso(turma As String) As List(Of ModuloEmAtraso)

        If _modulosAtrasoTurma.ContainsKey(turma) Then
            Return _modulosAtrasoTurma(turma)
        End If

        Dim impSvc As New InovarProfissionalDAL.DAL.ImpressoesService
        Dim svc As New InovarProfissionalDAL.DAL.TurmaService
        Dim c As Integer = 1
        Dim b As Boolean = False
        Dim e As Boolean = False
        Dim m As Boolean = False
        Dim modulo As Boolean = True
        ' The window runs from the start of the report period to the date given by
        ' DataPeriodoInicioProximoFimAnoLetivo. The same end date bounds both the arrears query
        ' and the summaries search.
        Dim inicio As Date = MyBase.Armazem.DataPeriodoInicio(MyBase.Periodo, MyBase.TipoOrg)
        Dim fim As Date = MyBase.Armazem.DataPeriodoInicioProximoFimAnoLetivo(MyBase.Periodo, MyBase.TipoOrg)
        Dim result As New List(Of ModuloEmAtraso)
        Dim idTurma As Integer = turma.CInteger
        ' Distinct removes repeated student ids before they go to the printing service.
        Dim alunos As List(Of Integer) = svc.DaListaAlunosTurma(idTurma).Select(Function(x) x.FK_Aluno).Distinct().ToList()
        Dim result2 As DataTable = impSvc.ImprimirRelacaoAlunosModuloAtraso(idTurma, c, modulo, b, alunos, m, e, fim)
        If result2.Rows.Count > 0 Then
            ' Summaries are queried only when the service returned arrears rows.
            Dim ultimosSumarios = GetUltimosSumarios(idTurma, inicio, fim)
            ' Keys take the form "subjectId#moduleCode", for example subject 7, module "3" gives
            ' "7#3". Grouping first keeps ToDictionary from throwing on a repeated key, and the
            ' first row of each group wins.
            Dim sum As Dictionary(Of String, Date?) = ultimosSumarios.GroupBy(Function(x) x.Fk_Disciplina & "#" & x.Codigo).ToDictionary(Function(x) x.Key, Function(z) z.First.UltimoSumario)

            For Each row As DataRow In result2.Rows
                ' DataRows.Try is given "" as the fallback, so missing values become empty strings
                ' rather than Nothing.
                Dim num As String = InovarMais.Core.Extensions.Data.DataRows.Try(Of String)(row, "NumProcesso", "")
                Dim disciplina As String = InovarMais.Core.Extensions.Data.DataRows.Try(Of String)(row, "Disciplina", "")
                Dim idDisciplina As String = InovarMais.Core.Extensions.Data.DataRows.Try(Of String)(row, "IDDisciplina", "")

                ' Only columns ModuloAtraso1 to ModuloAtraso17 are read, so one row yields at most
                ' 17 entries.
                For i As Integer = 1 To 17
                    Dim modAtraso As String = InovarMais.Core.Extensions.Data.DataRows.Try(Of String)(row, "ModuloAtraso" & i, "")

                    If Not String.IsNullOrWhiteSpace(modAtraso) Then
                        Dim key As String = idDisciplina & "#" & modAtraso
                        ' A match needs the same subject id text on both sides: IDDisciplina read
                        ' as a string here, and Fk_Disciplina concatenated from an integer in the
                        ' dictionary key.
                        Dim doPeriodo As Boolean = sum.ContainsKey(key)
                        Dim newModAtraso As New ModuloEmAtraso With {.Number = num, .CodModulo = modAtraso, .Modulo = "", .Disciplina = disciplina, .DoPeriodo = doPeriodo}
                        result.Add(newModAtraso)
                    End If

                Next
            Next

        End If
        ' Empty results are cached as well, so a class with no arrears is not queried again.
        _modulosAtrasoTurma(turma) = result
        Return result
    End Function


    ''' <summary>
    ''' Row shape for ToTypedList; the property names must match the query aliases FK_Disciplina,
    ''' Codigo and UltimoSumario.
    ''' </summary>
    Private Class ModulosSumarios
        Public Property Fk_Disciplina As Integer
        Public Property Codigo As String
        Public Property UltimoSumario As Date?
    End Class

    ''' <summary>
    ''' For each subject and module of the class, returns the date of the last summary. A module is
    ''' included only when its count of summaries has reached its CargaHorariaTempos and its last
    ''' summary falls between inicio and fim. For example, a module with load 30 and 30 summaries,
    ''' the last inside the window, is returned; with 29 summaries it is not.
    ''' </summary>
    Private Function GetUltimosSumarios(idTurma As Integer, inicio As Date, fim As Date) As List(Of ModulosSumarios)
        Dim qry As String =
            "select FK_Disciplina, Codigo, Max(datasumario) UltimoSumario from p_professorsumario join m_distribuicaomodulo on PK_DistribuicaoModulo=FK_DistribuicaoModulo " &
            "join C_ModuloCurricular on PK_ModuloCurricular= FK_ModuloCurricular where fk_turma = @idTurma " &
            " group by FK_Disciplina, Codigo,CargaHorariaTempos having COUNT(PK_ProfessorSumario) >= m_distribuicaomodulo.CargaHorariaTempos AND Max(DataSumario) between @inicio AND @fim "

        ' The class id and dates are bound as parameters, not concatenated into the SQL text.
        Dim dt As DataTable = InovarMais.Core.SQL.Q(BdItem.InovarProfissional, qry,
                                   InovarMais.Core.SQL.Parameter(Of Integer)("IdTurma", idTurma),
                                   InovarMais.Core.SQL.Parameter(Of Date)("inicio", inicio),
                                   InovarMais.Core.SQL.Parameter(Of Date)("fim", fim))

        Return InovarMais.Core.Extensions.Data.DataTables.ToTypedList(Of ModulosSumarios)(dt)

    End Function

    Public Function GetTotalAlunosTurmaComNotas(turma As String) As Integer
        Return GetAlunosTurmaInscritosComNotas(turma).CountDistinct
    End Function

    Public Function GetTotalAlunosAnoComNotas() As Integer
        Return GetAlunosAnoInscritosComNotas.CountDistinct
    End Function

    ''' <summary>
    ''' Tuple equality compares by value, so a subject that appears more than once collapses to one
    ''' name/sigla pair.
    ''' </summary>
    Private Function GetDisciplinasAvaliadasNomesAndSiglas(turma As String) As List(Of Tuple(Of String, String))
        Dim discips = Me.GetDisciplinasAvaliadasModulos(turma)
        Return discips.Select(Function(x) Tuple.Create(x.Disciplina.Nome, x.Disciplina.Sigla)).Distinct.ToList
    End Function

    Public Function GetDisciplinasModulosSiglas(turma As String) As List(Of String)
        Return GetDisciplinasModulosSiglas(GetDisciplinasAvaliadasModulos(turma))
    End Function

    ''' <summary>
    ''' Produces one label per module in the form "SIG - code", in the order
    ''' GetDisciplinasAvaliadasModulos sorted them. The chart relies on this order matching the
    ''' order of its values.
    ''' </summary>
    Public Function GetDisciplinasModulosSiglas(discips As List(Of DisciplinaModulos)) As List(Of String)

        Dim result As New List(Of String)

        For Each d As DisciplinaModulos In discips
            For Each modulo In d.Modulos
                result.Add(d.Disciplina.Sigla & " - " & modulo.Codigo)
            Next
        Next

        Return result

    End Function

    Private Function GetDisciplinasAvaliadasNomes(turma As String) As List(Of String)
        Dim discips = Me.GetDisciplinasAvaliadasModulos(turma)
        Return discips.Select(Function(x) x.Disciplina.Nome).Distinct.ToList
    End Function

    ''' <summary>
    ''' Flattens the subjects into (subject, module) pairs in sorted order;
    ''' GetDistribuicaoAvaliacoesAlunos pages over these pairs.
    ''' </summary>
    Private Function GetDisciplinaModuloAvaliados(turma As String) As List(Of Tuple(Of Disciplina, Modulo))
        Dim fullModulesDisciplinas = GetDisciplinasAvaliadasModulos(turma)
        Dim r As New List(Of Tuple(Of Disciplina, Modulo))

        For Each disc In fullModulesDisciplinas
            For Each mod1 In disc.Modulos
                r.Add(Tuple.Create(disc.Disciplina, mod1))
            Next
        Next

        Return r

    End Function

    Private _disciplinasModulos As List(Of DisciplinaModulos)
    Private _disciplinasModulosTurma As String
    Private Function GetDisciplinasAvaliadasModulos(turma As String) As List(Of DisciplinaModulos)

        ' Filled for the turma passed and kept while later calls ask for the same turma; a
        ' different turma rebuilds the list.
        If _disciplinasModulos Is Nothing OrElse _disciplinasModulosTurma <> turma Then
            Dim alunos = Me.GetAlunosTurmaInscritos(turma)
            ' Subjects and modules come from the grades the class's enrolled students hold for the
            ' current period, filtered by _todasNotas.
            Dim disciplinasModulos = alunos.GetDisciplinasEModulosComNotas(Me.Periodo, _todasNotas)

            For Each d In disciplinasModulos
                ' AlfaNumericComparer orders numeric codes by value, so modules 1, 2 and 10 appear
                ' in that order instead of 1, 10, 2.
                d.Modulos = d.Modulos.OrderBy(Function(x) x.Codigo, New AlfaNumericComparer).ToList
            Next

            _disciplinasModulos = disciplinasModulos
            _disciplinasModulosTurma = turma
        End If

        Return _disciplinasModulos

    End Function

    ''' <summary>
    ''' The class is passed as a one-item list, so lessons given and planned are counted for this
    ''' class only.
    ''' </summary>
    Public Overrides Function GetDAD1(turma As String) As DataTable
        Dim discips = GetDisciplinasAvaliadasModulos(turma)
        Dim alunos = Me.GetAlunosTurmaInscritosComNotas(turma)
        Return GetAvaliacoesPorGamaModulos(discips, New List(Of String) From {turma}, alunos)
    End Function

    Public Function GetDAD3(turma As String) As DataTable
        Dim discips = GetDisciplinasAvaliadasModulos(turma)
        Dim alunos = Me.GetAlunosTurmaInscritosComNotas(turma)
        Return GetSucessoInsucessoModulos(turma, discips, alunos)
    End Function

    Public Function GetGraficoIntervaloNotasModulos(turma As String) As Byte()
        Return Me.GetGraficoIntervaloNotasPorDisciplinaModulos(turma)
    End Function


    ''' <summary>
    ''' For each subject, adds a header row with the subject average and placeholder values. Then
    ''' adds one row per module with the count of grades in each of the five grade intervals, the
    ''' module average, planned and given lessons, absences, and the absence rate.
    ''' </summary>
    Private Function GetAvaliacoesPorGamaModulos(disciplinas As List(Of DisciplinaModulos), idsTurmasParaAulasDadas As List(Of String), alunos As List(Of Student)) As DataTable
        Dim result As New DataTable
        result.Columns.Add("Disciplina", GetType(String))
        result.Columns.Add("Classif1", GetType(Integer))
        result.Columns.Add("Classif2", GetType(Integer))
        result.Columns.Add("Classif3", GetType(Integer))
        result.Columns.Add("Classif4", GetType(Integer))
        result.Columns.Add("Classif5", GetType(Integer))
        result.Columns.Add("ClassifM", GetType(Double))
        result.Columns.Add("AulasP", GetType(Integer))
        result.Columns.Add("AulasD", GetType(Integer))
        result.Columns.Add("FaltasD", GetType(Integer))
        result.Columns.Add("Percentagem", GetType(Double))

        Dim anteriores As New List(Of DW.PeriodsEnum)
        Dim ate As Integer = CInt(Me.Periodo)

        For i As Integer = 1 To ate
            anteriores.Add(CType(i, DW.PeriodsEnum))
        Next

        For Each d In disciplinas

            Dim disciplinaNome As String = d.Disciplina.Nome
            Dim media As Double = alunos.MediaNotasNumericas(disciplinaNome, Me.Periodo)
            Dim mediaString As String = media.ToString("0.00")

            ' The zeros fill the interval columns, and the -1 values mark lessons, absences and
            ' rate as not applicable on a subject row.
            result.Rows.Add(d.Disciplina.Nome, 0, 0, 0, 0, 0, mediaString, -1, -1, -1, -1)

            For Each m In d.Modulos
                media = alunos.MediaNotasNumericas(disciplinaNome, Me.Periodo, m.Codigo)
                Dim mediaStringModulo As String = media.ToString("0.00")

                ' Only unjustified, unregistered and disciplinary absences are counted.
                Dim faltas As Integer = alunos.ContaFaltas(New AbsenceTypeEnum() {AbsenceTypeEnum.Injustificada, AbsenceTypeEnum.SemRegisto, AbsenceTypeEnum.Indisciplina}, disciplinaNome, m.Codigo)
                Dim alunosTotal = alunos.Count
                Dim atp = MyBase.Armazem.GetAulasDadasByTurmas(idsTurmasParaAulasDadas, disciplinaNome, TipoEnsino.Profissional, m.Codigo)
                Dim aulasDadas As Integer = atp.Dadas
                Dim aulasPrevistas As Integer = atp.Previstas
                Dim maximoAulasView As Integer = aulasDadas * alunosTotal
                ' The rate is measured against the maximum possible absences, lessons given times
                ' students. For example, 12 absences with 20 lessons given and 15 students give 12
                ' / 300 × 100 = 4.00. With no lessons given the rate is 0 instead of a division by
                ' zero.
                Dim percentagem As Double = If(maximoAulasView = 0, 0.0, faltas / maximoAulasView * 100)

                ' The module label is cut to 60 characters by TrimEndByWord. The five counts
                ' follow intervalosNotas from index 0 to 4, matching columns Classif1 to Classif5.
                result.Rows.Add(TrimEndByWord(m.CodigoNome(True), 60),
                                alunos.ContaTotalNotas(Me.Periodo, disciplinaNome, m.Codigo, intervalosNotas(0).Gama.ToArray), alunos.ContaTotalNotas(Me.Periodo, disciplinaNome, m.Codigo, intervalosNotas(1).Gama.ToArray),
                                alunos.ContaTotalNotas(Me.Periodo, disciplinaNome, m.Codigo, intervalosNotas(2).Gama.ToArray), alunos.ContaTotalNotas(Me.Periodo, disciplinaNome, m.Codigo, intervalosNotas(3).Gama.ToArray),
                                alunos.ContaTotalNotas(Me.Periodo, disciplinaNome, m.Codigo, intervalosNotas(4).Gama.ToArray), mediaStringModulo,
                                aulasPrevistas, aulasDadas, faltas, percentagem.ToString("0.00"))
            Next

        Next

        Return result

    End Function

    ''' <summary>
    ''' The failure count for a module is the number of distinct students with a negative grade in
    ''' it, plus this period's arrears entries for those same students. The success count covers
    ''' merit grades. Both are rated against the students whose subject enrolment is valid at the
    ''' end of the period.
    ''' </summary>
    Private Function GetSucessoInsucessoModulos(turma As String, disciplinas As List(Of DisciplinaModulos), alunos As List(Of Student)) As DataTable

        Dim result As New DataTable
        result.Columns.Add("Disciplina", GetType(String))
        result.Columns.Add("NumeroInsucesso", GetType(Integer))
        result.Columns.Add("PercentagemInsucesso", GetType(Double))
        result.Columns.Add("NumeroSucesso", GetType(Integer))
        result.Columns.Add("PercentagemSucesso", GetType(Double))
        result.Columns.Add("PaintSucesso", GetType(Boolean))
        result.Columns.Add("PaintInsucesso", GetType(Boolean))

        'restrito ao periodo
        Dim list = GetModulosAtraso(turma)
        ' Keeps only arrears whose module was completed inside the report window.
        Dim coll = list.FindAll(Function(x) x.DoPeriodo)

        For Each d In disciplinas

            Dim chn As String = d.Disciplina.Nome
            ' The subject header row fills only the name; the other columns stay null.
            result.Rows.Add(chn)
            ' Highlighting is switched off for these two subjects, matched by exact trimmed name.
            Dim paint As Boolean = Trim(chn) <> "Educação Moral e Religiosa" AndAlso Trim(chn) <> "Educação Física"
            Dim alunosOk As List(Of Student) = alunos.ComSituacaoDisciplinaValida(turma, chn, Me._fimPeriodo)

            Dim somaTotais As Integer = alunosOk.CountDistinct

            ' Keeps only arrears of students in alunosOk, matched by process number.
            Dim modulos = coll.FindAll(Function(x) alunosOk.Any(Function(z) z.Number = x.Number))

            For Each mod2 In d.Modulos

                ' Matches on subject name and module code, so the arrears subject name must equal
                ' d.Disciplina.Nome exactly.
                Dim modulosEmAtraso As Integer = modulos.CountW(Function(x) x.Disciplina = chn AndAlso x.CodModulo = mod2.Codigo)

                Dim somaNotaNegativa As Integer = alunosOk.ComNotas(Me.Periodo, chn, mod2.Codigo, Me._todasNotasNegativas).CountDistinct + modulosEmAtraso

                Dim rate1 As String = DW.Utils.Percent(somaNotaNegativa, somaTotais).ToString("0.00")

                Dim somaNotasMerito As Integer = alunosOk.ComNotas(Me.Periodo, chn, mod2.Codigo, Me._todasNotasMerito).CountDistinct

                Dim rate2 As String = DW.Utils.Percent(somaNotasMerito, somaTotais).ToString("0.00")

                ' The rates are compared as their formatted strings converted back with CDbl; a
                ' rate of 50.00 or more sets the flag.
                Dim paintInsucesso As Boolean = paint AndAlso CDbl(rate1) >= CDbl(50.ToString("0.00"))
                Dim paintSucesso As Boolean = paint AndAlso CDbl(rate2) >= CDbl(50.ToString("0.00"))
                ' Values follow the column order, so paintSucesso fills PaintSucesso and comes
                ' before paintInsucesso.
                result.Rows.Add(TrimEndByWord(mod2.CodigoNome(True), 68), somaNotaNegativa, rate1, somaNotasMerito, rate2, paintSucesso, paintInsucesso)

            Next


        Next

        Return result

    End Function

    ''' <summary>
    ''' The quadro 6 variants differ only in the boolean flags and the builder they pass the class
    ''' and year students to.
    ''' </summary>
    Function getquadro6(turma As String, level As DW.LevelEnum) As DataTable

        Dim alunos = Me.GetAlunosTurmaInscritosComNotas(turma)
        Dim alunosAno = Me.GetAlunosAnoInscritosComNotas()

        Return GetAvaliacoesPorHabilitacao(alunos, alunosAno, False, True, False)

    End Function

    Public Function GetQuadro6_2(turma As String, level As DW.LevelEnum) As DataTable

        Dim alunos = Me.GetAlunosTurmaInscritosComNotas(turma)
        Dim alunosAno = Me.GetAlunosAnoInscritosComNotas()

        Return GetAvaliacoesPorHabilitacao(alunos, alunosAno, False, False, False)
    End Function

    Public Function GetQuadro6_2_3(turma As String, level As DW.LevelEnum) As DataTable

        Dim alunos = Me.GetAlunosTurmaInscritosComNotas(turma)
        Dim alunosAno = Me.GetAlunosAnoInscritosComNotas()

        Return GetAvaliacoesPorHabilitacao(alunos, alunosAno, True, False, False)
    End Function

    Public Function GetQuadro6_3(turma As String, level As DW.LevelEnum) As DataTable

        Dim alunos = Me.GetAlunosTurmaInscritosComNotas(turma)
        Dim alunosAno = Me.GetAlunosAnoInscritosComNotas()

        Return GetAvaliacoesPorGenero(alunos, alunosAno, False)
    End Function

    Public Function GetQuadro6_3_2(turma As String, level As DW.LevelEnum) As DataTable

        Dim alunos = Me.GetAlunosTurmaInscritosComNotas(turma)
        Dim alunosAno = Me.GetAlunosAnoInscritosComNotas()
        ' The ASE levels are taken from the class students only, not from the whole year.
        Dim escaloes As List(Of String) = alunos.GetEscaloesASE.ToList

        Return GetAvaliacoesPorEscalaoASE(alunos, alunosAno, escaloes, False)
    End Function

    Public Function GetDAD2(turma As String) As DataTable
        Dim alunos = Me.GetAlunosTurmaInscritosComNotas(turma)
        Return GetPercentagemNotas(alunos, turma)
    End Function

    Public Function GetDAD4(turma As String) As DataTable
        Dim alunos = Me.GetAlunosTurmaInscritosComNotas(turma)
        Return GetPercentagemNegativasPorGeneroProfissional(turma, alunos, False)
    End Function


    ''' <summary>
    ''' Splits the (subject, module) pairs into pages of n columns. For each page, DadosDisciplinas
    ''' gets a table with one row per student, and TotaisDisciplinas gets a one-row table of module
    ''' averages. The class and year summary is computed once and shared by all pages.
    ''' </summary>
    Public Function GetDistribuicaoAvaliacoesAlunos(turma As String) As DistribuicaoAvaliacoesAlunosResult


        Dim result As New DistribuicaoAvaliacoesAlunosResult

        result.TotaisTurmaAno = GetTotaisTurmaAno(turma)
        result.TotaisTurmaAnoAsDataTable = GetTotaisTurmaAnoAsDataTable(result.TotaisTurmaAno)

        Dim n As Integer = GetNumeroMaximoDeDisciplinasNew()

        Dim fullModulesDisciplinas = GetDisciplinaModuloAvaliados(turma)

        Dim fullModulesDisciplinasNomes() As String = fullModulesDisciplinas.Select(Function(x) x.Item1.Nome).Distinct.ToArray
        Dim alunos = Me.GetAlunosTurmaInscritosComNotas(turma).OrderBy(Function(x) x.Nome)


        Dim modulos = GetModulosAtraso(turma)
        Dim doPeriodoModulos = modulos.FindAll(Function(x) x.DoPeriodo)

        ' For example, 23 pairs with n = 10 give 3 pages of 10, 10 and 3 columns. With no pairs
        ' the divisor is raised to 1, so one empty page is still produced.
        Dim divisor = Math.Ceiling(fullModulesDisciplinas.Count / n)
        If divisor = 0 Then
            divisor = 1
        End If

        For i As Double = 1 To divisor

            'disciplinas para cabeçalho 
            Dim cabecalhoDisciplinaList As New List(Of String)
            ' Page i takes pairs (i−1)·n+1 to i·n.
            Dim disciplinas = fullModulesDisciplinas.Skip(CInt((i - 1) * n)).Take(n)

            Dim nInion = CInt(disciplinas.Count)
            ' Counts the blank cells that pad each student row so every page has the same width.
            Dim nFalta = GetNumeroMaximoDeDisciplinasNew() - disciplinas.Count

            Dim table2 As New DataTable 'esta tabela serve para fazer as medias e as negativas por disciplina
            table2.Columns.Add("Aluno", GetType(String))

            Dim table As New DataTable ' esta tabela servira para as notas dos alunos

            ' Columns beyond the pairs on this page get an empty name, which DataTable replaces
            ' with a default one. A partial page therefore still has n grade columns.
            For k As Integer = 1 To n
                Dim coluna As String = If(k <= nInion, "NotaDisc" & k, "")
                table2.Columns.Add(coluna, GetType(String))
                table.Columns.Add(coluna, GetType(String))
            Next

            table2.Columns.Add("Media", GetType(String))
            table2.Columns.Add("NumNegativas", GetType(String))
            table2.Columns.Add("Faltas", GetType(String))

            For Each aluno As Student In alunos

                Dim notas As New List(Of Double)

                Dim alinea As New List(Of String)
                alinea.Add(ReduzNomeEColocaPriLetraMaiuscula(CType(aluno, Person).Nome))

                For Each cont In disciplinas
                    ' A grade of 0 is shown as "--" and left out of the list. Positive grades
                    ' print with at most one decimal, for example 14.5 gives "14.5" and 14 gives
                    ' "14".
                    Dim nota As Double = aluno.GetNotaDisciplinaModulo(cont.Item1.Nome, cont.Item2.Codigo, MyBase.Periodo)
                    If nota > 0 Then
                        notas.Add(nota)
                    End If

                    alinea.Add(If(nota = 0, "--", nota.ToString(("0.#"))))

                Next

                For l As Integer = 1 To nFalta
                    alinea.Add("")
                Next

                ' Absences are summed over all subject names in the report, not only this page's
                ' subjects, so every page shows the same total.
                Dim somaFaltas As Integer = aluno.ContaFaltasDisciplinas(Me.Periodo, New AbsenceTypeEnum() {AbsenceTypeEnum.Injustificada, AbsenceTypeEnum.SemRegisto, AbsenceTypeEnum.Indisciplina}, fullModulesDisciplinasNomes, Armazem.Year)

                ' Counts the student's numeric negatives plus their arrears from this period,
                ' matched by process number.
                Dim negativas As Integer = aluno.ContaNegativasAlunoNumeric(Me.Periodo) + doPeriodoModulos.CountW(Function(x) x.Number = aluno.Number)

                Dim media As Double = aluno.MediaAluno(Me.Periodo)

                ' media is a Double, so a zero prints as "--". negativas with "0" picks the
                ' Integer overload, where "0" is the zero replacement, so a student with no
                ' negatives prints "0". somaFaltas prints "" when it is zero.
                alinea.AddRange({Format(media, "0.00"), Format(negativas, "0"), Format(somaFaltas)})

                table2.Rows.Add(alinea.ToArray)

            Next

            result.DadosDisciplinas.Add(table2)

            table.Columns.Add("Media", GetType(String))
            table.Columns.Add("Neg", GetType(String))

            '#14652 adicionado quadro com media
            '1 coluna com media de todos os alunos de cada discip presente no quadro corrente

            Dim alinea2 As New List(Of String)

            ' Computes one average per module on this page, in the same column order as the
            ' student table.
            For Each cont In disciplinas

                Dim media As Double = alunos.MediaNotasNumericas(cont.Item1.Nome, Me.Periodo, cont.Item2.Codigo)
                alinea2.Add(Me.Format(media, "0.00"))

            Next

            ' The row has fewer values than the table has columns; the remaining cells stay null.
            table.Rows.Add(alinea2.ToArray)

            '2305
            table.Rows(0).Item("Media") = Format(result.TotaisTurmaAno.Turma.Media, "0.00")

            result.TotaisDisciplinas.Add(table)

        Next


        Return result


    End Function

    ''' <summary>
    ''' A zero value prints as zeroReplacer, "--" by default. Other values use the pattern, for
    ''' example 12.5 gives "12.50".
    ''' </summary>
    Private Function Format(value As Double, Optional formatPattern As String = "0.00", Optional zeroReplacer As String = "--") As String
        If value = 0 Then
            Return zeroReplacer
        End If
        Return value.ToString(formatPattern)
    End Function

    ''' <summary>
    ''' A zero value prints as the replacement, "" by default; other values print without
    ''' formatting.
    ''' </summary>
    Private Function Format(value As Integer, Optional zeroReplacer As String = "") As String
        If value = 0 Then
            Return zeroReplacer
        End If
        Return value.ToString()
    End Function

    ''' <summary>
    ''' Builds statistics for the class and the year from the numeric grades of the period. When the
    ''' class has no grades, it returns a default instance whose two TotaisMedias are all zeros, so
    ''' the year figures are not computed either.
    ''' </summary>
    Private Function GetTotaisTurmaAno(turma As String) As TotaisMediasAnoTurma
        Dim alunosTurma = Me.GetAlunosTurmaInscritosComNotas(turma)
        Dim alunosAno = Me.GetAlunosAnoInscritosComNotas()
        Dim notasTurma As Double() = alunosTurma.GetNotasNumericasToArray(Me.Periodo)
        Dim notasAno As Double() = alunosAno.GetNotasNumericasToArray(Me.Periodo)

        'são criados os totais se existirem notas para a turma. 
        Dim result As TotaisMediasAnoTurma

        If notasTurma.Count > 0 Then
            result = New TotaisMediasAnoTurma With {.Ano = New TotaisMedias(alunosAno.Count, notasAno), .Turma = New TotaisMedias(alunosTurma.Count, notasTurma)}
        Else
            result = New TotaisMediasAnoTurma
        End If


        Return result

    End Function

    ''' <summary>
    ''' Produces eight rows (mean, mode, standard deviation, minimum, quartiles, median, maximum)
    ''' with one decimal and columns for class and year. The table stays empty when there are no
    ''' class totals.
    ''' </summary>
    Private Function GetTotaisTurmaAnoAsDataTable(totais As TotaisMediasAnoTurma) As DataTable

        Dim result As New DataTable

        result.Columns.Add("Descritor")
        result.Columns.Add("Turma")
        result.Columns.Add("Ano")

        If totais IsNot Nothing AndAlso totais.Turma IsNot Nothing Then
            result.Rows.Add(New Object() {"Média", totais.Turma.Media.ToString("0.0"), totais.Ano.Media.ToString("0.0")})
            result.Rows.Add(New Object() {"Moda", totais.Turma.Moda.ToString("0.0"), totais.Ano.Moda.ToString("0.0")})
            result.Rows.Add(New Object() {"Desvio padrão", totais.Turma.Desvio.ToString("0.0"), totais.Ano.Desvio.ToString("0.0")})
            result.Rows.Add(New Object() {"Mínimo", totais.Turma.Minimo.ToString("0.0"), totais.Ano.Minimo.ToString("0.0")})
            result.Rows.Add(New Object() {"1.º quartil", totais.Turma.Quartil1.ToString("0.0"), totais.Ano.Quartil1.ToString("0.0")})
            result.Rows.Add(New Object() {"Mediana", totais.Turma.Mediana.ToString("0.0"), totais.Ano.Mediana.ToString("0.0")})
            result.Rows.Add(New Object() {"3.º quartil", totais.Turma.Quartil3.ToString("0.0"), totais.Ano.Quartil3.ToString("0.0")})
            result.Rows.Add(New Object() {"Máximo", totais.Turma.Maximo.ToString("0.0"), totais.Ano.Maximo.ToString("0.0")})
        End If

        Return result

    End Function

    ''' <summary>
    ''' Holds one student table and one averages table per page, at matching indexes, plus the
    ''' shared class and year summary.
    ''' </summary>
    Public Class DistribuicaoAvaliacoesAlunosResult


        Public Property DadosDisciplinas As New List(Of DataTable)
        Public Property TotaisDisciplinas As New List(Of DataTable)
        Public Property TotaisTurmaAno As New TotaisMediasAnoTurma
        Public Property TotaisTurmaAnoAsDataTable As DataTable
    End Class

    ''' <summary>
    ''' Desvio here is the difference of means, for example 13.2 − 12.5 ≈ 0.7, and
    ''' PreencheMediasTotais sends it to the subreports. It is not the standard deviation held in
    ''' TotaisMedias.Desvio.
    ''' </summary>
    Public Class TotaisMediasAnoTurma

        Public Property Ano As New TotaisMedias
        Public Property Turma As New TotaisMedias

        Public ReadOnly Property Desvio As Double
            Get
                Return Turma.Media - Ano.Media
            End Get
        End Property

    End Class

    Public Class TotaisMedias

        Public Property TotalAlunos As Integer
        Public Property Media As Double
        Public Property Moda As Double
        Public Property Desvio As Double
        Public Property Mediana As Double
        Public Property Maximo As Double
        Public Property Minimo As Double
        Public Property Quartil1 As Double
        Public Property Quartil3 As Double

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Fills the figures from the statistical extensions over the given grades. Max and Min
        ''' fall back to 0 on an empty array, because Enumerable.Max and Min throw on empty
        ''' sequences. The mode is the first one reported, or 0 when there is none.
        ''' </summary>
        Public Sub New(total As Integer, notas() As Double)
            Me.TotalAlunos = total
            Me.Media = notas.Mean
            Me.Desvio = notas.StandardDeviation
            Me.Maximo = If(notas.Length > 0, notas.Max, 0)
            Me.Minimo = If(notas.Length > 0, notas.Min, 0)
            Me.Mediana = notas.Median
            Me.Moda = notas.Modes.FirstOrDefault
            Me.Quartil1 = notas.OrderBy(Function(s) s).LowerQuartile
            Me.Quartil3 = notas.OrderBy(Function(s) s).UpperQuartile

        End Sub

    End Class

    ''' <summary>
    ''' Grades are keyed "subjectName#moduleCode". AddAval overwrites an earlier grade under the
    ''' same key, and GetAval looks it up with 0 as the fallback.
    ''' </summary>
    Public Class AvalsAlunoHelper
        Public Property Aluno As String
        Public Property Notas As Dictionary(Of String, Double) = New Dictionary(Of String, Double)
        Public Property Media As Double
        Public Property NumNegativas As Integer
        Public Property Faltas As Integer
        Public Sub AddAval(d As Disciplina, modulo As Modulo, aval As Double)
            Notas(AvalKey(d, modulo)) = aval
        End Sub
        Public Function GetAval(d As Disciplina, modulo As Modulo) As Double
            Return Notas.Try(AvalKey(d, modulo), 0)
        End Function
        Private Function AvalKey(d As Disciplina, modulo As Modulo) As String
            Return String.Join("#", {d.Nome, modulo.Codigo})
        End Function
    End Class


    ''' <summary>
    ''' Compares as integers when both strings parse, so "2" sorts before "10". Otherwise it falls
    ''' back to string comparison, so "10A" sorts before "2".
    ''' </summary>
    Public Class AlfaNumericComparer
        Implements IComparer(Of String)

        Public Function Compare(x As String, y As String) As Integer Implements IComparer(Of String).Compare
            Dim X1 As Integer
            Dim Y1 As Integer

            If Integer.TryParse(x, X1) AndAlso Integer.TryParse(y, Y1) Then
                Return X1.CompareTo(Y1)
            Else
                Return x.CompareTo(y)
            End If

        End Function


    End Class


    ''' <summary>
    ''' Builds the detail alíneas in this order: students considered, students not graded
    ''' quantitatively, the shared professional alíneas, the merit list, then DL 54. Labels come
    ''' from successive GetNextAlinea calls, so reordering the calls changes which label each block
    ''' gets.
    ''' </summary>
    Public Function GetDetailsDAA(idTurma As String, alineasHelper As AlineasHelper) As DataTable

        Dim alunos = Me.GetAlunosTurmaInscritos(idTurma).ToList
        Dim alunosComNotas = alunos.ComNotasNumericas(Me.Periodo).ToList

        Dim result As New DataTable

        result.Columns.Add("Alinea")
        result.Columns.Add("TituloAlinea")
        result.Columns.Add("Texto")

        Dim nAlinea As String = alineasHelper.GetNextAlinea

        result.Rows.Add(nAlinea, "Número de alunos considerados: " & alunosComNotas.CountDistinct)


        ' Keeps students without numeric grades who either have grades that are all
        ' non-quantitative or have alíneas.
        Dim alunosSemNotasQuantitativas As IEnumerable(Of Student) = alunos.Except(alunosComNotas) _
                                                            .Where(Function(al) (al.TenhoNotas(Me.Periodo) AndAlso Not al.TenhoNotasQuantitativas(Me.Periodo)) OrElse Not al.TenhoNotasQuantitativas(Me.Periodo) AndAlso al.TenhoAlineas(Me.Periodo))

        Dim alunosSemNotasQuantitativasList As List(Of Student) = alunosSemNotasQuantitativas.OrderBy(Function(x) x.Number).ToList
        nAlinea = alineasHelper.GetNextAlinea

        ' With nobody to list, a single row carries the zero count. Otherwise each student row
        ' repeats the title with the count.
        If alunosSemNotasQuantitativasList.Count = 0 Then
            result.Rows.Add(nAlinea, "Alunos não avaliados quantitativamente: " & alunosSemNotasQuantitativasList.Count, "")
        End If

        For Each Aluno As Student In alunosSemNotasQuantitativasList

            Dim listaNomes As New List(Of String)

            If Aluno.Matricula.CEI Then listaNomes.Add("Aluno CEI")
            If Aluno.TenhoAlineas(Me.Periodo) Then listaNomes.Add("Com alíneas")
            ' Each student is annotated in small italics as a CEI student and/or as having
            ' alíneas.
            result.Rows.Add(nAlinea, "Alunos não avaliados quantitativamente: " & alunosSemNotasQuantitativasList.Count, AlineasGetAlunoAsString(Aluno) & ", " & StringToSmallItalycHTML(" (" & String.Join(",", listaNomes) & ")"))

        Next

        'segue alíneas comuns, verificaçao attr em cfg usado por GetDetalhesReportComum para saber se para desenhar alínea

        Dim temConfigComportamento = TurmaTemConfigComportamento(idTurma.CInteger)

        GetDetalhesReportComumProfissional(result, idTurma, alunos, temConfigComportamento, alineasHelper)

        Dim nlineas As New List(Of String)

        nAlinea = alineasHelper.GetNextAlinea

        ' When moral is off, the moral subject names are passed to both the merit selection and
        ' the per-student averaging.
        If Not Me.moral Then
            nlineas = DW.Utils.NomeDisciplinasMoral()
        End If

        Dim meritoLinhas = alunosComNotas.DoQuadroDeMerito(Me.Periodo, notaMerito, nlineas.ToArray) _
                                     .OrderBy(Function(x) x.Nome).ToList


        Dim tem As Boolean = meritoLinhas.Count > 0

        If Not tem Then
            result.Rows.Add(nAlinea, "Alunos com média ≥ " & notaMerito & " : " & meritoLinhas.Count, "")
        Else
            For Each aluno As Student In meritoLinhas

                ' The average shown is recomputed from RatesToDoubleArray with the same
                ' exclusions, and the number of those grades is shown as the module count.
                Dim notas As Double() = aluno.RatesToDoubleArray(Me.Periodo, False, nlineas.ToArray)
                Dim modsComMedia = notas.Count
                Dim media = notas.Mean.ToString("0.00")

                result.Rows.Add(nAlinea, "Alunos com média ≥ " & notaMerito & " : " & meritoLinhas.Count, String.Format("{0}, {1} ({2} módulos)", AlineasGetAlunoAsString(aluno), media, modsComMedia))

            Next
        End If

        GetDetalhesDL54(result, alineasHelper)

        Return result

    End Function

    ''' <summary>
    ''' Groups the arrears by process number. Students without arrears are left out, so the result's
    ''' Count is the number of students with arrears.
    ''' </summary>
    Private Function GetModulosAtrasoAluno(idTurma As String, alunos As List(Of Student), modsAtraso As List(Of ModuloEmAtraso)) As Dictionary(Of Student, List(Of ModuloEmAtraso))
        Dim result As New Dictionary(Of Student, List(Of ModuloEmAtraso))
        Dim alunosAtraso = modsAtraso.ToLookup(Function(x) x.Number)

        For Each aluno In alunos
            Dim personalModsAtraso As IEnumerable(Of ModuloEmAtraso) = alunosAtraso(aluno.Number)

            If personalModsAtraso.Any Then
                result(aluno) = personalModsAtraso.ToList
            End If

        Next

        Return result

    End Function

    ''' <summary>
    ''' For each student, adds one row with the name, then one indented row per subject listing each
    ''' module with its absence description. When there are no students, adds one row with the title
    ''' and blank text.
    ''' </summary>
    Private Sub FillDetalhesAtingiuFaltas(ByRef result As DataTable, alinea As String, alunos As IEnumerable(Of AtingiuLimitesFaltasAluno), isMetade As Boolean, totalSpaces As Integer)

        Dim titulo As String = If(isMetade, "Alunos que atingiram ou ultrapassaram metade do limite de faltas: ", "Alunos que atingiram ou ultrapassaram o limite de faltas: ")

        If alunos.Count = 0 Then
            result.Rows.Add(alinea, titulo, "")
        End If

        For Each aluno In alunos.OrderBy(Function(x) x.Aluno.Nome)
            result.Rows.Add(alinea, titulo, AlineasGetAlunoAsString(aluno.Aluno))

            For Each ddm In aluno.Faltas.GroupBy(Function(x) x.Disciplina)
                result.Rows.Add(alinea, titulo, AddWithSpacesHTML(ddm.Key & ": " & String.Join(", ", ddm.Select(Function(m) StringToSmallItalycHTML("Módulo: " & m.Modulo.Codigo & " " & m.DescricaoFaltas))), totalSpaces))
            Next

        Next

    End Sub

    ''' <summary>
    ''' Produces rows for 0 to 5 negatives and for "&gt;5". Each row holds the "female - male"
    ''' counts and the share of all students. A student's negatives are their grades in
    ''' _todasNotasNegativas plus this period's arrears. For example, 3 students with exactly 2
    ''' negatives, 2 female and 1 male, give row "2" with "2 - 1". Students recorded as neither
    ''' gender add to the denominator only.
    ''' </summary>
    Public Function GetPercentagemNegativasPorGeneroProfissional(turma As String, alunos As List(Of Student), apenasNegativasNumericas As Boolean) As DataTable

        Dim result As New DataTable
        result.Columns.Add("NumNegativas")
        result.Columns.Add("NumAlunos")
        result.Columns.Add("PercentagemAlunos")

        'descartar negativas de recuperaçao mas ficam os avaliados qualitativamente (continuam a contar como negativas).
        Dim negativasPorAluno As New Dictionary(Of Student, Integer)

        '#15034
        Dim modsAtraso = GetModulosAtraso(turma)
        Dim doPeriodo = modsAtraso.FindAll(Function(x) x.DoPeriodo)

        ' Counts this period's arrears per process number.
        Dim doPeriodoNegativasLookup = doPeriodo.ToLookup(Function(x) x.Number, Function(y) y).ToDictionary(Function(z) z.Key, Function(w) w.Count())

        For Each aluno In alunos

            Dim total As Integer = aluno.CountRatesAluno(Me.Periodo, Me._todasNotasNegativas)

            'negativas do periodo
            If doPeriodoNegativasLookup.ContainsKey(aluno.Number) Then
                total += doPeriodoNegativasLookup(aluno.Number)
            End If

            negativasPorAluno(aluno) = total
        Next

        Dim max As Integer = 0

        For i As Integer = max To 5

            Dim alunosThis = negativasPorAluno.Where(Function(x) x.Value = i).Select(Function(x) x.Key)
            Dim totalFem As Integer = alunosThis.DoGenero(GenderEnum.Feminino).CountDistinct

            Dim totalMasc As Integer = alunosThis.DoGenero(GenderEnum.Masculino).CountDistinct

            result.Rows.Add(i.ToString, totalFem & " - " & totalMasc, DW.Utils.Percent(totalFem + totalMasc, alunos.CountDistinct).ToString("0.0"))
        Next

        Dim alunosAcima = negativasPorAluno.Where(Function(x) x.Value > 5)

        Dim totalFem6 As Integer = alunosAcima.Where(Function(x) x.Key.Sexo = GenderEnum.Feminino).Select(Function(x) x.Key).CountDistinct
        Dim totalMasc6 As Integer = alunosAcima.Where(Function(x) x.Key.Sexo = GenderEnum.Masculino).Select(Function(x) x.Key).CountDistinct

        result.Rows.Add(">5", totalFem6 & " - " & totalMasc6, DW.Utils.Percent(totalFem6 + totalMasc6, alunos.CountDistinct).ToString("0.0"))

        Return result

    End Function


    ''' <summary>
    ''' Draws a 710×500 stacked bar chart with one bar per module, labelled "SIG - code". Each bar
    ''' is stacked by the five grade intervals, coloured red, orange, yellow, light green and green.
    ''' Each series takes its values in the same subject and module order as the legends.
    ''' </summary>
    Protected Function GetGraficoIntervaloNotasPorDisciplinaModulos(turma As String) As Byte()

        Dim discipModules = GetDisciplinasAvaliadasModulos(turma)
        Dim disciplinas As List(Of String) = GetDisciplinasModulosSiglas(discipModules)
        Dim alunos = Me.GetAlunosTurmaInscritosComNotas(turma)


        Dim colorNegative As Color = Color.Red
        Dim colorMid1 As Color = Color.Orange
        Dim colorMid2 As Color = Color.Yellow
        Dim colorMid3 As Color = Color.LightGreen
        Dim colorMerit As Color = Color.Green

        Dim cores As New List(Of Color)
        Dim com() As Integer = {1, 2, 3, 4, 5}

        cores.AddRange({colorNegative, colorMid1, colorMid2, colorMid3, colorMerit})

        Dim valsList2 As New List(Of Double)
        Dim valsList3 As New List(Of Double)
        Dim valsList As New List(Of Double)
        Dim valsList4 As New List(Of Double)
        Dim valsList5 As New List(Of Double)

        Dim chart As New BarChart(String.Empty, 710, 500)
        chart.StackSeries = True
        chart.SetColumnLegends(disciplinas)

        Dim nLabels As New List(Of String)
        For Each intervalo In com
            Dim vals As New List(Of Double)

            Dim v() As String = intervalosNotas(intervalo - 1).Gama.ToArray()

            For Each d In discipModules

                For Each m In d.Modulos
                    ' Computes the share of this interval's grades for the module, rounded to 2
                    ' decimals.
                    Dim r = alunos.PercentagemNotas(d.Disciplina.Nome, m.Codigo, Me.Periodo, v, _todasNotas)
                    vals.Add(Math.Round(r, 2))
                Next

            Next

            ' The label joins the first and last values of the range, for example a range from
            ' "10" to "13" gives "10-13". An interval whose label has already been used adds no
            ' series.
            Dim nLabel As String = v(0) & "-" & v(v.Count - 1)

            If Not nLabels.Contains(nLabel) Then
                chart.AddValueSeries(nLabel, vals, cores(intervalo - 1))
                nLabels.Add(nLabel)
            End If


        Next

        chart.Generate()

        Return chart.ToByteArray

    End Function

    Public Function GetTotalAlunosComNotasPorSexoString(turma As String) As String
        Dim alunos = Me.GetAlunosTurmaInscritosComNotas(turma)
        Return GetTotalAlunosPorSexoString(alunos)
    End Function

    ''' <summary>
    ''' The query does not select Processo; GetModulosEF fills it afterwards.
    ''' </summary>
    Private Class ModulosEF
        Public Property IdAluno As Integer
        Public Property Processo As Integer
        Public Property Disciplina As String
        Public Property CodModulo As String
        Public Property DataSituacao As Date

    End Class

    ''' <summary>
    ''' In subject mode, limits are summed per curricular matrix. For example, modules with limits
    ''' 4, 6 and 5 give one entry with Max 15, carrying the first module's code and subject name.
    ''' </summary>
    Private Function GetLimitesFaltas(idTurma As Integer) As List(Of LimitesFaltasDisciplinaModulo)
        Dim cursoSVC As New DAL.CursoService

        Dim result = cursoSVC.GetMaximoFaltasMXTurmaModulos(idTurma, AnoLetivo, True, Me._sumariosPorHoraInicioFim)

        Dim r As New List(Of LimitesFaltasDisciplinaModulo)

        If Me._limitesFaltasModulo Then
            For Each dto In result
                Dim ent As New LimitesFaltasDisciplinaModulo With {.CodModulo = dto.Codigo_Modulo, .Disciplina = dto.Nome_Disciplina, .Max = dto.Maximo_Faltas}
                r.Add(ent)
            Next
        Else
            For Each g In result.GroupBy(Function(x) x.PK_MatrizCurricular)
                Dim dto = g.First
                Dim ent As New LimitesFaltasDisciplinaModulo With {.CodModulo = dto.Codigo_Modulo, .Disciplina = dto.Nome_Disciplina, .Max = g.Sum(Function(x) x.Maximo_Faltas)}
                r.Add(ent)
            Next
        End If

        Return r

    End Function

    ''' <summary>
    ''' A student whose enrolment is annulled gets only their name and the situation date as
    ''' yyyymmdd. Other students get their annulled subjects with dates and, for the remaining
    ''' subjects, modules with situation 4 inside the period and their dates. Students with nothing
    ''' to list are left out.
    ''' </summary>
    Private Function GetAlunosEF(alunos As List(Of Student), idTurma As Integer) As List(Of Alineas_AlunoLinhas)
        Dim result As New List(Of Alineas_AlunoLinhas)


        Dim modsEF = GetModulosEF(idTurma, 4, _inicioPeriodo, _fimPeriodo)

        ' Keys take the form "processNumber#subjectName" and are matched against aluno.Number. An
        ' entry whose Processo was not filled keeps 0 and matches no student.
        Dim modsEFLookup = modsEF.ToLookup(Function(x) x.Processo & "#" & x.Disciplina)

        For Each aluno In alunos
            Dim numProcesso As String = AlineasGetAlunoAsString(aluno.Number, CType(aluno, Person).Nome)

            If aluno.TemSituacaoMatricula(New RegistrationSituationEnum() {RegistrationSituationEnum.Anulada}, _fimPeriodo) Then
                result.Add(New Alineas_AlunoLinhas With {.Aluno = numProcesso & " (" & aluno.Matricula.SituationDate.To_yyyymmdd_ZeroPadded & ")"})
            Else

                Dim linha As New Alineas_AlunoLinhas With {.Aluno = numProcesso}

                Dim listaDisciplinas As New List(Of String)

                For Each disc In aluno.Disciplinas

                    If disc.Situation = RegistrationSituationEnum.Anulada Then

                        linha.Linhas.Add(CType(disc, Disciplina).Nome & " (" & disc.DataSituacao.To_yyyymmdd_ZeroPadded & ")")

                    Else
                        Dim modsEFDisc = modsEFLookup(aluno.Number & "#" & CType(disc, Disciplina).Nome)
                        If modsEFDisc.Any Then
                            linha.Linhas.Add(CType(disc, Disciplina).Nome & ": " & String.Join(", ", modsEFDisc.Select(Function(x) StringToSmallItalycHTML("Módulo: " & x.CodModulo & " (" & x.DataSituacao.To_yyyymmdd_ZeroPadded & ")"))))
                        End If
                    End If

                Next

                If linha.Linhas.Any Then
                    result.Add(linha)
                End If

            End If

        Next

        Return result

    End Function

    ''' <summary>
    ''' Returns distinct module lines of the class whose module situation equals idSituacao and
    ''' whose situation date is present and falls between the two dates, with time parts dropped.
    ''' </summary>
    Private Function GetModulosEF(idTurma As Integer, idSituacao As Integer, inicio As Date, fim As Date) As List(Of ModulosEF)

        Dim modsEF As List(Of ModulosEF) = (
            DAL.DB.Select(
            "Distinct " & DAL.Matricula.Columns.Fk_Aluno & " IdAluno",
            DAL.Disciplina.Columns.NomeExtenso & " Disciplina",
            DAL.ModuloCurricular.Columns.Codigo & " CodModulo",
            DAL.LinhaMatriculaModulo.Columns.DataSituacaoModulo & " DataSituacao").
            From(DAL.LinhaMatriculaModulo.Schema).
            InnerJoin(DAL.LinhaMatricula.Pk_LinhaMatriculaColumn, DAL.LinhaMatriculaModulo.Fk_LinhaMatriculaColumn).
            InnerJoin(DAL.DistribuicaoModulo.Pk_DistribuicaoModuloColumn, DAL.LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn).
            InnerJoin(DAL.ModuloCurricular.Pk_ModuloCurricularColumn, DAL.DistribuicaoModulo.Fk_ModuloCurricularColumn).
            InnerJoin(DAL.Matricula.Pk_MatriculaColumn, DAL.LinhaMatricula.Fk_MatriculaColumn).
            InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn).
            InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(DAL.Disciplina.Pk_DisciplinaColumn, DAL.MatrizCurricular.Fk_DisciplinaColumn).
            Where(DAL.LinhaMatriculaModulo.Columns.Fk_SituacaoModulo).IsEqualTo(idSituacao).
                And(DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).
                AndExpression(DAL.LinhaMatriculaModulo.Columns.DataSituacaoModulo).IsNotNull.
                And(DAL.LinhaMatriculaModulo.Columns.DataSituacaoModulo).IsBetweenAnd(inicio.Date, fim.Date).
                CloseExpression().
                ExecuteTypedList(Of ModulosEF)
            )

        If modsEF.Any Then

            ' Maps student ids to process numbers; ids missing from the map keep Processo at 0.
            Dim hash = UtilService.HashProcessosENomesAlunos(modsEF.Select(Function(x) x.IdAluno))

            For Each mod1 In modsEF
                If hash.ContainsKey(mod1.IdAluno) Then
                    mod1.Processo = hash(mod1.IdAluno).Item1
                End If
            Next
        End If


        Return modsEF

    End Function

    ''' <summary>
    ''' Returns nothing when the setting is off. Otherwise returns the distinct ids of absence lines
    ''' recovered through the class's summaries dated between inicio and fim.
    ''' </summary>
    Private Function GetIdsFaltasRecuperadas(idTurma As Integer, inicio As Date, fim As Date) As List(Of Integer)

        If Not Me._faltasRecuperadasContam Then
            Return New List(Of Integer)
        End If

        Dim linhasFaltas = (
            DAL.DB.Select(
            "Distinct " & DAL.EstatutoAlunoSumarioRecupera.Columns.Fk_LinhaMatriculaFalta & " IdFalta").
            From(DAL.EstatutoAlunoSumarioRecupera.Schema).
            InnerJoin(DAL.ProfessorSumario.Pk_ProfessorSumarioColumn, DAL.EstatutoAlunoSumarioRecupera.Fk_SumarioColumn).
            Where(DAL.ProfessorSumario.Columns.Fk_Turma).IsEqualTo(idTurma).And(DAL.ProfessorSumario.Columns.DataSumario).IsBetweenAnd(inicio.ToSqlDate, fim.ToSqlDate).
            ExecuteDataSet().Tables(0)
            ).ColumnAsList(Of Integer)()

        Return linhasFaltas

    End Function

    ''' <summary>
    ''' Writes the class and year totals, the means and their difference into five named subreports,
    ''' each of which must exist in the report. A zero mean prints as "--".
    ''' </summary>
    Friend Sub PreencheMediasTotais(d As TotaisMediasAnoTurma, crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass)

        For Each subName In {"EB135_Sub_c2", "EB135_Sub_c3", "EB135_Sub_c4", "EB135_SubD", "EB135_SubD2"}

            Dim rp = crRpt.Subreports(subName)
            rp.SetFormula("TotalTurma", d.Turma.TotalAlunos)
            rp.SetFormula("TotalAno", d.Ano.TotalAlunos)
            rp.SetFormula("MediaTurma", Format(d.Turma.Media, "0.00", "--"))

            rp.SetFormula("MediaAno", Format(d.Ano.Media, "0.00", "--"))
            rp.SetFormula("Desvio", Format(d.Desvio, "0.00", "--"))

        Next

    End Sub

    ''' <summary>
    ''' Returns true when the class has the behaviour configuration stored as extra data.
    ''' </summary>
    Private Function TurmaTemConfigComportamento(idTurma As Integer) As Boolean
        Dim dadosExtraSvc As IDadosExtraTurmaService = New DadosExtraTurmaProfissionalService
        Return dadosExtraSvc.Exists(idTurma, IDadosExtraTurmaService.Key.ConfigComportamento)
    End Function

    ''' <summary>
    ''' Cuts by characters, not by words: with maxSize 60, a 75-character name becomes its first 57
    ''' characters plus "...". Null, blank and short strings come back unchanged.
    ''' </summary>
    Private Function TrimEndByWord(str As String, maxSize As Integer) As String
        If String.IsNullOrWhiteSpace(str) Then
            Return str
        ElseIf str.Length <= maxSize Then
            Return str
        Else
            Dim buffer As String = "..."
            Return str.SafeSubstring(0, maxSize - buffer.Length) & buffer
        End If

    End Function


#Region "Alíneas comuns (profissional)"

    ''' <summary>
    ''' The alíneas every professional class report shares, in this order: half and full absence
    ''' limit per module (or per subject, by the school's setting; unjustified, unregistered and
    ''' disciplinary absences from the start of the year, recovered absences left out when they do
    ''' not count), modules in arrears, students excluded for absences, disciplinary absences,
    ''' behaviour records and the DL 54 measures.
    ''' </summary>
    Private Sub GetDetalhesReportComumProfissional(ByRef result As DataTable, idTurma As String, alunos As List(Of Student), turmaTemConfigComportamento As Boolean, alineasHelper As AlineasHelper)
        Dim id As Integer = idTurma.CInteger
        Dim tipos = New AbsenceTypeEnum() {AbsenceTypeEnum.Injustificada, AbsenceTypeEnum.SemRegisto, AbsenceTypeEnum.Indisciplina}
        ' Absences are counted from the start of the first period to the end of the current one.
        ' The list is empty when GetIdsFaltasRecuperadas finds its setting off.
        Dim recuperadas = GetIdsFaltasRecuperadas(id, _inicioPrimeiroPeriodo, _fimPeriodo)
        Dim limites = GetLimitesFaltas(id)

        ' The half-limit alínea is filled before the full-limit one, and module lines are indented
        ' by 4.
        FillDetalhesAtingiuFaltas(result, alineasHelper.GetNextAlinea, alunos.QueAtingiramMetadeLimiteDeFaltasModulos(limites, tipos, _inicioPrimeiroPeriodo, _fimPeriodo, recuperadas), True, 4)
        FillDetalhesAtingiuFaltas(result, alineasHelper.GetNextAlinea, alunos.QueAtingiramLimiteDeFaltasModulos(limites, tipos, _inicioPrimeiroPeriodo, _fimPeriodo, recuperadas), False, 4)

        ' Modules in arrears: one row per student, then one per subject with its modules.
        Dim alinea As String = alineasHelper.GetNextAlinea
        ' Arrears are looked up with the class string as given, sharing the cache entry with other
        ' callers that pass the same string. This list includes all arrears, not only those from
        ' this period.
        Dim atraso = GetModulosAtrasoAluno(idTurma, alunos, GetModulosAtraso(idTurma))
        Dim tituloAtraso As String = "Alunos com módulos em atraso: " & atraso.Count
        If atraso.Count = 0 Then result.Rows.Add(alinea, tituloAtraso, "")
        For Each a In atraso.OrderBy(Function(x) x.Key.Nome)
            result.Rows.Add(alinea, tituloAtraso, AlineasGetAlunoAsString(a.Key))
            For Each d In a.Value.GroupBy(Function(x) x.Disciplina)
                result.Rows.Add(alinea, tituloAtraso, AddWithSpacesHTML(d.Key & ": " & StringToSmallItalycHTML(String.Join(", ", d.Select(Function(m) "Módulo: " & m.CodModulo))), 4))
            Next
        Next

        ' Students excluded for absences (annulled subjects or modules).
        alinea = alineasHelper.GetNextAlinea
        ' Covers only the current period, from _inicioPeriodo to _fimPeriodo, unlike the absence
        ' limits above.
        Dim excluidos = GetAlunosEF(alunos, id)
        Dim tituloEF As String = "Alunos excluídos por faltas: " & excluidos.Count
        If excluidos.Count = 0 Then result.Rows.Add(alinea, tituloEF, "")
        For Each a In excluidos
            result.Rows.Add(alinea, tituloEF, a.Aluno)
            For Each linha In a.Linhas
                result.Rows.Add(alinea, tituloEF, AddWithSpacesHTML(linha, 4))
            Next
        Next

        ' Each of the following helpers takes its own labels, so they keep coming after the
        ' exclusion alínea.
        Alineas_FaltasFD(result, alineasHelper.GetNextAlinea, alunos)
        Alineas_Comportamentos(result, alineasHelper, alunos, turmaTemConfigComportamento)
        GetDetalhesDL54(result, alineasHelper)
    End Sub

#End Region

End Class
