Imports System.Drawing
Imports InovarMais.Core.Shared

Namespace DL54

    ''' <summary>
    ''' The statistics of the measures' effectiveness of one school year (table dl54_avaliacao),
    ''' restricted to students (by process number), a class or a school year when these are given.
    ''' </summary>
    Public Class DL54_EstatisticaAvaliacaoService

        ''' <summary>A stacked chart's data: one column per legend, one series per effectiveness.</summary>
        Public Class Dl54_DadosGrafico
            ''' <summary>
            ''' TemDados is False when no evaluation is left after the filters. AlunosConsiderados
            ''' counts the distinct students among those evaluations, not the columns.
            ''' </summary>
            Public Property TemDados As Boolean
            Public Property AlunosConsiderados As Integer
            ''' <summary>
            ''' The i-th value of each series belongs to the i-th legend.
            ''' </summary>
            Public Property LegendasSeries As New List(Of String)
            Public Property ValueSeries As New List(Of Dl54_Serie)
        End Class

        Public Class Dl54_Serie
            Public Property NomeSerie As String
            Public Property Valores As New List(Of Double)
            ''' <summary>
            ''' Set from the effectiveness's position in DL54_AvaliacaoMedidas.Todas.
            ''' </summary>
            Public Property Cor As Color
        End Class

        ''' <summary>
        ''' One evaluation: a student's effectiveness in one subject at the moment read.
        ''' </summary>
        Private Class Linha
            Public IdAluno As Integer
            Public Processo As String
            Public NomeAluno As String
            Public IdTurma As Integer
            Public NomeTurma As String
            Public IdAno As Integer
            Public Disciplina As DL54_DisciplinaComNome
            Public Eficacia As DL54_AvaliacaoMedidas
        End Class

        Private ReadOnly _app As AppItem
        Private ReadOnly _anoLetivo As Integer
        Private ReadOnly _processos As List(Of String)
        ''' <summary>
        ''' Nothing means no filter on class or on year.
        ''' </summary>
        Private ReadOnly _idTurma As Integer?
        Private ReadOnly _idAno As Integer?

        Public Sub New(app As AppItem, anoLetivo As Integer, processos As List(Of String), idTurma As Integer?, idAno As Integer?)
            _app = app
            _anoLetivo = anoLetivo
            _processos = processos
            _idTurma = idTurma
            _idAno = idAno
        End Sub

        ''' <summary>
        ''' Reads all evaluations of the application, year and moment, narrowed by the optional
        ''' filters and ordered by student name and subject name. The CASTs give a type to the class
        ''' and year parameters when Nothing is passed. Rows whose effectiveness id FromId turns
        ''' into Nothing are dropped, so every Linha has an Eficacia.
        ''' </summary>
        Private Function Ler(idMomento As String) As List(Of Linha)
            Return Rows("SELECT id_aluno, processo, nome_aluno, id_turma, nome_turma, id_ano, id_disciplina, id_grupo, id_tipo, nome_reduzido, nome_extenso, eficacia FROM dl54_avaliacao " &
                        "WHERE aplicacao = @app AND ano_letivo = @ano AND id_momento = @m AND (CAST(@t AS integer) IS NULL OR id_turma = @t) AND (CAST(@a AS integer) IS NULL OR id_ano = @a) AND (@semP OR processo = ANY(@p)) " &
                        "ORDER BY nome_aluno, nome_extenso",
                        "app", CInt(_app), "ano", _anoLetivo, "m", If(idMomento, ""), "t", _idTurma, "a", _idAno,
                        "semP", _processos Is Nothing, "p", If(_processos, New List(Of String)).ToArray()).
                Select(Function(r) New Linha With {.IdAluno = Int(r, "id_aluno"), .Processo = Str(r, "processo"), .NomeAluno = Str(r, "nome_aluno"), .IdTurma = Int(r, "id_turma"),
                    .NomeTurma = Str(r, "nome_turma"), .IdAno = Int(r, "id_ano"), .Eficacia = DL54_AvaliacaoMedidas.FromId(Int(r, "eficacia")),
                    .Disciplina = New DL54_DisciplinaComNome(Int(r, "id_disciplina"), Int(r, "id_grupo"), Int(r, "id_tipo"), Str(r, "nome_reduzido"), Str(r, "nome_extenso"))}).
                Where(Function(l) l.Eficacia IsNot Nothing).ToList()
        End Function

        ''' <summary>For each column (legend, key) the number of evaluations of each effectiveness.</summary>
        Private Shared Function Grafico(linhas As List(Of Linha), colunas As List(Of KeyValuePair(Of String, Func(Of Linha, Boolean)))) As Dl54_DadosGrafico
            ' Example: two students, one with three evaluations, give AlunosConsiderados 2 and
            ' TemDados True.
            Dim g As New Dl54_DadosGrafico With {.TemDados = linhas.Count > 0, .AlunosConsiderados = linhas.Select(Function(l) l.IdAluno).Distinct().Count(),
                                                 .LegendasSeries = colunas.Select(Function(c) c.Key).ToList()}
            Dim cores = {Color.SeaGreen, Color.Orange, Color.Firebrick}
            ' One series per effectiveness, in the order of Todas. Each value counts the rows of
            ' that effectiveness accepted by the column's predicate. With columns "Inglês" and
            ' "Matemática" and two rows of the first effectiveness in Matemática only, the first
            ' series is {0, 2}.
            For i = 0 To DL54_AvaliacaoMedidas.Todas.Length - 1
                Dim tipo = DL54_AvaliacaoMedidas.Todas(i)
                g.ValueSeries.Add(New Dl54_Serie With {.NomeSerie = tipo.Descricao, .Cor = cores(i),
                                  .Valores = colunas.Select(Function(c) CDbl(linhas.Where(Function(l) l.Eficacia.IsEqual(tipo) AndAlso c.Value(l)).Count())).ToList()})
            Next
            Return g
        End Function

        ''' <summary>By subject (only the named subjects when disciplinas is given).</summary>
        Public Function GetDadosGrafico(idMomento As String, disciplinas As List(Of String)) As Dl54_DadosGrafico
            ' Nothing keeps all subjects; otherwise subjects must match a given full name exactly.
            Dim linhas = Ler(idMomento).Where(Function(l) disciplinas Is Nothing OrElse disciplinas.Contains(l.Disciplina.NomeExtenso)).ToList()
            ' One column per distinct full subject name, in alphabetical order.
            Dim colunas = linhas.Select(Function(l) l.Disciplina.NomeExtenso).Distinct().OrderBy(Function(n) n).
                Select(Function(n) New KeyValuePair(Of String, Func(Of Linha, Boolean))(n, Function(l) l.Disciplina.NomeExtenso = n)).ToList()
            Return Grafico(linhas, colunas)
        End Function

        ''' <summary>By class.</summary>
        Public Function GetDadosGraficoTurmas(idMomento As String) As Dl54_DadosGrafico
            Dim linhas = Ler(idMomento)
            ' One column per class key, labelled and sorted by the class name of its first row.
            ' Two classes with the same name therefore give two columns with the same legend.
            Dim colunas = linhas.GroupBy(Function(l) l.IdTurma).OrderBy(Function(g) g.First().NomeTurma).
                Select(Function(g) New KeyValuePair(Of String, Func(Of Linha, Boolean))(g.First().NomeTurma, Function(l) l.IdTurma = g.Key)).ToList()
            Return Grafico(linhas, colunas)
        End Function

        ''' <summary>By subject within each school year (niveis: year key to name), only the named subjects.</summary>
        Public Function GetDadosGraficoDisciplinaAnos(idMomento As String, disciplinas As List(Of String), niveis As Dictionary(Of Integer, String)) As Dl54_DadosGrafico
            ' Rows of years not in niveis are dropped before counting, so they are left out of
            ' AlunosConsiderados as well.
            Dim linhas = Ler(idMomento).Where(Function(l) niveis.ContainsKey(l.IdAno) AndAlso (disciplinas Is Nothing OrElse disciplinas.Contains(l.Disciplina.NomeExtenso))).ToList()
            Dim colunas As New List(Of KeyValuePair(Of String, Func(Of Linha, Boolean)))
            ' Years come in key order, and within each year its subjects in alphabetical order.
            ' For example, subject "Português" with niveis {7: "7.º ano"} gives the legend
            ' "Português (7.º ano)".
            For Each nivel In niveis.OrderBy(Function(n) n.Key)
                For Each d In linhas.Where(Function(l) l.IdAno = nivel.Key).Select(Function(l) l.Disciplina.NomeExtenso).Distinct().OrderBy(Function(n) n)
                    ' Copies the year and subject into locals captured by this column's predicate,
                    ' so each column tests its own pair.
                    Dim idAno = nivel.Key, nome = d
                    colunas.Add(New KeyValuePair(Of String, Func(Of Linha, Boolean))(d & " (" & nivel.Value & ")", Function(l) l.IdAno = idAno AndAlso l.Disciplina.NomeExtenso = nome))
                Next
            Next
            Return Grafico(linhas, colunas)
        End Function

        ''' <summary>For each effectiveness asked, the students (one entry each) with the subjects evaluated so.</summary>
        Public Function GetAlunosComAvaliacaoMedidasByTipo(idMomento As String, tipos As List(Of DL54_AvaliacaoMedidas)) As Dictionary(Of DL54_AvaliacaoMedidas, List(Of DL54_EstatisticaAlunoDisciplinas))
            ' Rows are read once and reused for every effectiveness asked.
            Dim linhas = Ler(idMomento)
            Dim r As New Dictionary(Of DL54_AvaliacaoMedidas, List(Of DL54_EstatisticaAlunoDisciplinas))
            For Each tipo In tipos
                Dim t = tipo
                ' Students are grouped by id, taking process and name from their first row and one
                ' subject per matching row. An effectiveness nobody got maps to an empty list, and
                ' a repeated entry in tipos overwrites the same key.
                r(tipo) = linhas.Where(Function(l) l.Eficacia.IsEqual(t)).GroupBy(Function(l) l.IdAluno).
                    Select(Function(g) New DL54_EstatisticaAlunoDisciplinas With {.IdAluno = g.Key, .Processo = g.First().Processo, .NomeAluno = g.First().NomeAluno,
                        .TipoAvaliacao = t, .Disciplinas = g.Select(Function(l) l.Disciplina).ToList()}).ToList()
            Next
            Return r
        End Function

    End Class

End Namespace
