Imports DW
Imports DW.Entities
Imports InovarMais.Core.Extensions.Statistical

''' <summary>
''' The statistics of one school year at the end of a period (EB135b): the year's grades by subject
''' and grade band, and the classes of the year side by side (means, success, failure, negative
''' grades, statistics, parents' schooling, gender and ASE tier), one page of classes at a time.
''' The methods that take a number skip that many classes of the year (ordered by name) and take
''' the page's number of classes given to the constructor.
''' </summary>
Public Class CRViewModelRelatorioFinalPeriodoAnoDataWareHousing
    Inherits CRViewModelDataWareHousingBase

    Private ReadOnly _turmasPorPagina As Integer
    Private ReadOnly _isPrimeiroCiclo As Boolean

    ''' <summary>The share (0-100) of each grade among all the year's grades of the period, set by DaPercentagemPorNotaAno.</summary>
    Public Property PercentagemPorNota As New Dictionary(Of String, Double)

    Public Sub New(tipoEnsino As DW.TipoEnsino, l As LevelEnum, anoLetivo As Integer, p As PeriodoEB135, turmasPorPagina As Integer, escolaAcores As Boolean, nif As String)
        MyBase.New(tipoEnsino, {l}, l, anoLetivo, p, escolaAcores, nif)
        _turmasPorPagina = turmasPorPagina
        _isPrimeiroCiclo = IsPrimeiroCiclo(l)
        ' The first cycle uses its qualitative bands; the other years the warehouse's correspondence.
        If _isPrimeiroCiclo Then
            SetIntervalosNotas(InovarServices.ClassesNotas.GetNotasPrimeiroCiclo, False)
        Else
            SetIntervalosNotas(InovarServices.DataWareHouseLoader.GetCorrespondenciaNotas(Not LevelEnum.AnosSecundario.Contains(l)), True)
        End If
        InitEstatDL54ByAno(If(LevelEnum.AnosSecundario.Contains(l), AppItem.DL54Secundario, AppItem.DL54Basico))
    End Sub

#Region "Turmas da página"
    Private Function TurmasPagina(ignorar As Integer) As List(Of Classe)
        Return GetTurmas(Level).Skip(ignorar).Take(_turmasPorPagina).ToList()
    End Function

    Public Function GetTurmasDoAno(ignorar As Integer) As List(Of String)
        Return TurmasPagina(ignorar).Select(Function(x) x.ID).ToList()
    End Function

    Public Function GetTurmasString(ignorar As Integer) As List(Of String)
        Return TurmasPagina(ignorar).Select(Function(x) x.Nome).ToList()
    End Function

    Private Function AlunosTurma(idTurma As String) As List(Of Student)
        Return GetAlunosAnoInscritosComNotas().Where(Function(x) x.Matricula.IDClasse = idTurma).ToList()
    End Function

    ''' <summary>The mean of the numeric grades, or on the first cycle the share of positive grades.</summary>
    Private Function Media(alunos As IEnumerable(Of Student)) As Double
        If _isPrimeiroCiclo Then Return alunos.PercentagemNotas(Periodo, _todasNotasPositivas, _todasNotas)
        Return alunos.MediaNotasNumericas(Periodo)
    End Function

    Private Function Media(alunos As IEnumerable(Of Student), disciplina As String) As Double
        If _isPrimeiroCiclo Then Return alunos.PercentagemComNotas(disciplina, Periodo, _todasNotasPositivas, _todasNotas)
        Return alunos.MediaNotasNumericas(disciplina, Periodo)
    End Function

    ''' <summary>The per-class values of a page, padded with zeros to the page's number of classes.</summary>
    Private Function PorTurma(ignorar As Integer, valor As Func(Of List(Of Student), Double)) As List(Of Double)
        Dim l = TurmasPagina(ignorar).Select(Function(t) Math.Round(valor(AlunosTurma(t.ID)), 2)).ToList()
        While l.Count < _turmasPorPagina
            l.Add(0)
        End While
        Return l
    End Function

    ''' <summary>One row per subject of the year: the subject, one value per class of the page and the year's value.</summary>
    Private Function TabelaDisciplinasTurmas(ignorar As Integer, valor As Func(Of List(Of Student), String, Double), formato As String) As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add("Disciplina", GetType(String))
        For i = 1 To _turmasPorPagina
            dt.Columns.Add("Turma" & i, GetType(String))
        Next
        dt.Columns.Add("Global", GetType(String))
        Dim turmas = TurmasPagina(ignorar)
        If turmas.Count = 0 Then Return dt
        Dim alunosAno = GetAlunosAnoInscritosComNotas()
        For Each d In GetNomesDisciplinas(Level)
            Dim linha As New List(Of Object) From {d}
            For i = 0 To _turmasPorPagina - 1
                If i < turmas.Count Then
                    Dim v = valor(AlunosTurma(turmas(i).ID), d)
                    linha.Add(If(v = 0, "", v.ToString(formato)))
                Else
                    linha.Add("")
                End If
            Next
            linha.Add(valor(alunosAno, d).ToString(formato))
            dt.Rows.Add(linha.ToArray())
        Next
        Return dt
    End Function
#End Region

#Region "Quadro 1 e 2: avaliações por disciplina"
    Public Function GetDAD1() As DataTable
        Return GetAvaliacoesPorGama(GetNomesDisciplinas(Level), GetTurmas(Level).Select(Function(x) x.ID).ToList(), GetAlunosAnoInscritosComNotas(), _isPrimeiroCiclo)
    End Function

    ''' <summary>The share of the year's grades in each of the five bands.</summary>
    Public Function GetDAD1Percentegens() As List(Of String)
        Dim alunos = GetAlunosAnoInscritosComNotas()
        Return Enumerable.Range(0, 5).Select(Function(i) alunos.PercentagemNotas(Periodo, intervalosNotas(i).Gama.ToArray(), _todasNotas).ToString("0.00")).ToList()
    End Function

    Public Function GetDAD2() As DataTable
        Return GetSucessoInsucesso(GetNomesDisciplinas(Level), GetAlunosAnoInscritosComNotas())
    End Function

    ''' <summary>The year's share of negative grades (Item1) and of merit grades (Item2).</summary>
    Public Function GetDAD2Percentegens() As Tuple(Of String, String)
        Dim alunos = GetAlunosAnoInscritosComNotas()
        Return Tuple.Create(alunos.PercentagemNotas(Periodo, _todasNotasNegativas, _todasNotas).ToString("0.00"),
                            alunos.PercentagemNotas(Periodo, _todasNotasMerito, _todasNotas).ToString("0.00"))
    End Function
#End Region

#Region "Quadros 3 a 5: turmas por disciplina"
    Public Function GetDAA(ignorar As Integer) As DataTable
        Return TabelaDisciplinasTurmas(ignorar, Function(a, d) Media(a, d), "0.00")
    End Function

    Public Function GetDAAGlobal(ignorar As Integer) As List(Of Double)
        Return PorTurma(ignorar, Function(a) Media(a))
    End Function

    Public Function GetDAASucesso(ignorar As Integer) As DataTable
        Return TabelaDisciplinasTurmas(ignorar, Function(a, d) a.PercentagemNotas(d, Periodo, _todasNotasMerito, _todasNotas), "0.00")
    End Function

    Public Function GetDAAGlobalSuscesso(ignorar As Integer) As List(Of Double)
        Return PorTurma(ignorar, Function(a) a.PercentagemNotas(Periodo, _todasNotasMerito, _todasNotas))
    End Function

    Public Function GetDAAInsucesso(ignorar As Integer) As DataTable
        Return TabelaDisciplinasTurmas(ignorar, Function(a, d) a.PercentagemNotas(d, Periodo, _todasNotasNegativas, _todasNotas), "0.00")
    End Function

    Public Function GetDAAGlobalInsucesso(ignorar As Integer) As List(Of Double)
        Return PorTurma(ignorar, Function(a) a.PercentagemNotas(Periodo, _todasNotasNegativas, _todasNotas))
    End Function

    ''' <summary>For each class of the first page, the share of its students with at least one negative grade.</summary>
    Public Function GetListaTotalPercentInsucesso() As List(Of Double)
        Return PorTurma(0, Function(a) DW.Utils.Percent(a.ComTotalNotasSuperiorA(Periodo, 0, _todasNotasNegativas).CountDistinct(), a.CountDistinct()))
    End Function

    ''' <summary>The number of negative grades of each subject in each class of the page.</summary>
    Public Function GetDAAInsucesso2(ignorar As Integer) As DataTable
        Return TabelaDisciplinasTurmas(ignorar, Function(a, d) a.ContaTotalNotas(Periodo, d, _todasNotasNegativas), "0")
    End Function

    ''' <summary>Global1 to GlobalN: the number of negative grades of each class of the page; Global13: the year's.</summary>
    Public Function GetDAAInsucesso2Totais(ignorar As Integer) As Dictionary(Of String, String)
        Dim r As New Dictionary(Of String, String)
        Dim turmas = TurmasPagina(ignorar)
        For i = 0 To _turmasPorPagina - 1
            r("Global" & (i + 1)) = If(i < turmas.Count, ContaNegativas(AlunosTurma(turmas(i).ID)).ToString(), "")
        Next
        r("Global" & (_turmasPorPagina + 1)) = ContaNegativas(GetAlunosAnoInscritosComNotas()).ToString()
        Return r
    End Function

    ''' <summary>Percent1 to PercentN: the share of negative grades of each class of the page; PercentN+1: the year's.</summary>
    Public Function GetDAAInsucesso2Percentagens(ignorar As Integer) As Dictionary(Of String, Double)
        Dim r As New Dictionary(Of String, Double)
        Dim valores = GetDAAGlobalInsucesso(ignorar)
        For i = 0 To valores.Count - 1
            r("Percent" & (i + 1)) = valores(i)
        Next
        r("Percent" & (_turmasPorPagina + 1)) = Math.Round(GetAlunosAnoInscritosComNotas().PercentagemNotas(Periodo, _todasNotasNegativas, _todasNotas), 2)
        Return r
    End Function

    Private Function ContaNegativas(alunos As IEnumerable(Of Student)) As Integer
        Return GetNomesDisciplinas(Level).Sum(Function(d) alunos.ContaTotalNotas(Periodo, d, _todasNotasNegativas))
    End Function
#End Region

#Region "Quadros 6 a 8: gráfico, negativas e estatísticas"
    Public Function GetChart() As Byte()
        Return GetGraficoIntervaloNotasPorDisciplina(GetNomesDisciplinas(Level), GetAlunosAnoInscritosComNotas())
    End Function

    Private Function AlunosComNegativas(alunos As IEnumerable(Of Student), n As Integer) As Integer
        Return If(n > 5, alunos.ComTotalNotasSuperiorA(Periodo, 5, _todasNotasNegativas), alunos.ComTotalNotasIgualA(Periodo, n, _todasNotasNegativas)).CountDistinct()
    End Function

    ''' <summary>One row per class of the year: how many of its students have 0, 1, ... 5 and more than 5 negative grades.</summary>
    Public Function GetDNT() As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add("Turma", GetType(String))
        For Each c In {"Zero", "Um", "Dois", "Tres", "Quatro", "Cinco", "MaisDeCinco"}
            dt.Columns.Add(c, GetType(Integer))
        Next
        dt.Columns.Add("Total", GetType(Integer))
        For Each t In GetTurmas(Level)
            Dim alunos = AlunosTurma(t.ID)
            Dim linha As New List(Of Object) From {t.Nome}
            For n = 0 To 6
                linha.Add(AlunosComNegativas(alunos, n))
            Next
            linha.Add(alunos.CountDistinct())
            dt.Rows.Add(linha.ToArray())
        Next
        Return dt
    End Function

    ''' <summary>The share of the year's students with 0, 1, ... 5 and more than 5 negative grades.</summary>
    Public Function GetDNTTotais() As Tuple(Of String, String, String, String, String, String, String)
        Dim alunos = GetAlunosAnoInscritosComNotas()
        Dim total = alunos.CountDistinct()
        Dim p = Enumerable.Range(0, 7).Select(Function(n) DW.Utils.Percent(AlunosComNegativas(alunos, n), total).ToString("0.0")).ToArray()
        Return New Tuple(Of String, String, String, String, String, String, String)(p(0), p(1), p(2), p(3), p(4), p(5), p(6))
    End Function

    ''' <summary>Mean, mode, deviation, minimum, quartiles and maximum of the numeric grades of each class of the page and of the year.</summary>
    Public Function GetGtatistcsDAAno(ignorar As Integer) As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add("Descritor", GetType(String))
        For i = 1 To _turmasPorPagina
            dt.Columns.Add("Turma" & i, GetType(String))
        Next
        dt.Columns.Add("Global", GetType(String))
        Dim turmas = TurmasPagina(ignorar)
        If turmas.Count = 0 Then Return dt
        Dim notas = turmas.Select(Function(t) AlunosTurma(t.ID).GetNotasNumericasToArray(Periodo)).ToList()
        notas.Add(GetAlunosAnoInscritosComNotas().GetNotasNumericasToArray(Periodo))
        Dim indicadores As New List(Of Tuple(Of String, Func(Of IEnumerable(Of Double), Double))) From {
            Tuple.Create(Of String, Func(Of IEnumerable(Of Double), Double))("Média", Function(x) Average.Mean(x)),
            Tuple.Create(Of String, Func(Of IEnumerable(Of Double), Double))("Moda", Function(x) Average.Modes(x).FirstOrDefault()),
            Tuple.Create(Of String, Func(Of IEnumerable(Of Double), Double))("Desvio padrão", Function(x) Spread.StandardDeviation(x)),
            Tuple.Create(Of String, Func(Of IEnumerable(Of Double), Double))("Mínimo", Function(x) x.Min()),
            Tuple.Create(Of String, Func(Of IEnumerable(Of Double), Double))("1.º quartil", Function(x) Quartiles.LowerQuartile(x.OrderBy(Function(v) v))),
            Tuple.Create(Of String, Func(Of IEnumerable(Of Double), Double))("Mediana", Function(x) Average.Median(x)),
            Tuple.Create(Of String, Func(Of IEnumerable(Of Double), Double))("3.º quartil", Function(x) Quartiles.UpperQuartile(x.OrderBy(Function(v) v))),
            Tuple.Create(Of String, Func(Of IEnumerable(Of Double), Double))("Máximo", Function(x) x.Max())}
        For Each ind In indicadores
            Dim linha As New List(Of Object) From {ind.Item1}
            For i = 0 To _turmasPorPagina - 1
                linha.Add(If(i < turmas.Count AndAlso notas(i).Any(), ind.Item2(notas(i)).ToString("0.0"), ""))
            Next
            linha.Add(If(notas.Last().Any(), ind.Item2(notas.Last()).ToString("0.0"), ""))
            dt.Rows.Add(linha.ToArray())
        Next
        Return dt
    End Function
#End Region

#Region "Quadros 9 a 11: habilitações, género e escalão"
    ''' <summary>The mean (or on the first cycle the share of positive grades) of each class of the page, as text.</summary>
    Public Function GetListaDeMedias(ignorar As Integer) As List(Of String)
        Return TurmasPagina(ignorar).Select(Function(t) Media(AlunosTurma(t.ID)).ToString("0.00")).ToList()
    End Function

    ''' <summary>
    ''' One row per category: the number of students of each class of the page in it, the year's
    ''' total and the year's mean of the category's students.
    ''' </summary>
    Private Function TabelaCategorias(ignorar As Integer, categorias As List(Of String), categoria As Func(Of Student, String)) As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add("Habilitacao", GetType(String))
        For i = 1 To _turmasPorPagina
            dt.Columns.Add("Turma" & i, GetType(String))
        Next
        dt.Columns.Add("Total", GetType(String))
        dt.Columns.Add("Media", GetType(String))
        Dim turmas = TurmasPagina(ignorar)
        If turmas.Count = 0 Then Return dt
        Dim alunosAno = GetAlunosAnoInscritosComNotas()
        For Each c In categorias
            Dim cat = c
            Dim linha As New List(Of Object) From {cat}
            For i = 0 To _turmasPorPagina - 1
                linha.Add(If(i < turmas.Count, AlunosTurma(turmas(i).ID).Where(Function(a) categoria(a) = cat).CountDistinct().ToString(), ""))
            Next
            Dim doAno = alunosAno.Where(Function(a) categoria(a) = cat).ToList()
            linha.Add(doAno.CountDistinct().ToString())
            linha.Add(Media(doAno).ToString("0.00"))
            dt.Rows.Add(linha.ToArray())
        Next
        Return dt
    End Function

    ''' <summary>The higher (maior) or lower schooling of each student's two parents, with its order.</summary>
    Private Function HabilitacaoPais(maior As Boolean) As Dictionary(Of Integer, Tuple(Of String, Integer))
        Dim alunos = GetAlunosAnoInscritosComNotas()
        Dim mae = alunos.HabilitacoesDe(ParenteHabilitacao.Mae)
        Dim pai = alunos.HabilitacoesDe(ParenteHabilitacao.Pai)
        Dim r As New Dictionary(Of Integer, Tuple(Of String, Integer))
        For Each id In mae.Keys.Union(pai.Keys)
            Dim m As Tuple(Of String, Integer) = Nothing
            Dim p As Tuple(Of String, Integer) = Nothing
            mae.TryGetValue(id, m)
            pai.TryGetValue(id, p)
            If m Is Nothing Then
                r(id) = p
            ElseIf p Is Nothing Then
                r(id) = m
            Else
                r(id) = If((m.Item2 >= p.Item2) = maior, m, p)
            End If
        Next
        Return r
    End Function

    Private Function TabelaHabilitacoes(ignorar As Integer, habs As Dictionary(Of Integer, Tuple(Of String, Integer))) As DataTable
        Dim categorias = habs.Values.OrderBy(Function(x) x.Item2).ThenBy(Function(x) x.Item1).Select(Function(x) x.Item1).Distinct().ToList()
        Return TabelaCategorias(ignorar, categorias, Function(a) If(habs.ContainsKey(a.Id), habs(a.Id).Item1, Nothing))
    End Function

    Public Function GetMaiorHabiPaisAno(ignorar As Integer) As DataTable
        Return TabelaHabilitacoes(ignorar, HabilitacaoPais(True))
    End Function

    Public Function GetMenorHabiPaisAno(ignorar As Integer) As DataTable
        Return TabelaHabilitacoes(ignorar, HabilitacaoPais(False))
    End Function

    Public Function GetHabiEEAno(ignorar As Integer) As DataTable
        Return TabelaHabilitacoes(ignorar, GetAlunosAnoInscritosComNotas().HabilitacoesDe(ParenteHabilitacao.EncarregadoEducacao))
    End Function

    Public Function GetDistGenero(ignorar As Integer) As DataTable
        Return TabelaCategorias(ignorar, New List(Of String) From {"Masculino", "Feminino"},
                                Function(a) If(a.Sexo = GenderEnum.Masculino, "Masculino", If(a.Sexo = GenderEnum.Feminino, "Feminino", Nothing)))
    End Function

    Public Function GetDistEscalao(ignorar As Integer) As DataTable
        Return TabelaCategorias(ignorar, GetAlunosAnoInscritosComNotas().GetEscaloesASE().ToList(), Function(a) a.Matricula.EscalaoASE)
    End Function

    ''' <summary>Keeps in PercentagemPorNota the share of each grade among all the year's grades of the period.</summary>
    Public Sub DaPercentagemPorNotaAno()
        Dim alunos = GetAlunosAnoInscritosComNotas()
        PercentagemPorNota = _todasNotas.Distinct().ToDictionary(Function(n) n, Function(n) Math.Round(alunos.PercentagemNotas(Periodo, {n}, _todasNotas), 2))
    End Sub
#End Region

End Class
