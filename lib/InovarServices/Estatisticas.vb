Imports InovarMais.Core

Namespace InovarServices.StudentsBox

    Partial Public Class LinhaQuadroEstatisticaDiscipline
        ''' <summary>How many grades of each test (by test name) the subject of the class has.</summary>
        Public Property lRates As New Dictionary(Of String, Integer)
    End Class

    Partial Public Class LinhaQuadroEstatisticaDisciplinaSecundario
        ''' <summary>How many grades of each test (by the test's order) the subject of the class has.</summary>
        Public Property lRates As New Dictionary(Of Integer, Integer)
    End Class

End Namespace

Namespace InovarServices

    Partial Public Class ClassesNotas

        ''' <summary>
        ''' The qualitative bands of the first cycle: Insuficiente (I), a second band with no grade of
        ''' its own (so that, as in the numeric scales, the first two bands are the negative ones; its
        ''' range holds the placeholder "####" that no student gets, as the program's own 1st-cycle
        ''' scale of EB047 does, so that every band has a first and last grade), Suficiente (S), Bom (B)
        ''' and Muito Bom (MB).
        ''' </summary>
        Public Shared Function GetNotasPrimeiroCiclo() As List(Of ClassesNotas)
            Dim bandas = {Tuple.Create("Insuficiente", "I"), Tuple.Create("", "####"), Tuple.Create("Suficiente", "S"), Tuple.Create("Bom", "B"), Tuple.Create("Muito Bom", "MB")}
            Dim l As New List(Of ClassesNotas)
            For k = 0 To bandas.Length - 1
                Dim c As New ClassesNotas With {.Id = k + 1, .Ordem = k + 1, .Minimo = k + 1, .Maximo = k + 1, .Nome = bandas(k).Item1, .Descricao = bandas(k).Item1}
                If bandas(k).Item2 <> "" Then c.Gama.Add(bandas(k).Item2)
                l.Add(c)
            Next
            Return l
        End Function

        ''' <summary>Every grade of the bands, in band order.</summary>
        Public Shared Function GetNotasFlattened(classes As IEnumerable(Of ClassesNotas)) As IEnumerable(Of String)
            If classes Is Nothing Then Return Enumerable.Empty(Of String)()
            Return classes.SelectMany(Function(c) c.Gama).ToList()
        End Function

        ''' <summary>The grades of the bands that are numbers.</summary>
        Public Shared Function GetNotasNumericasFlattened(classes As IEnumerable(Of ClassesNotas)) As IEnumerable(Of String)
            Dim d As Double
            Return GetNotasFlattened(classes).Where(Function(n) Double.TryParse(n.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d)).ToList()
        End Function

        ''' <summary>The grades of the negative bands (the first two).</summary>
        Public Shared Function GetNegativasFlattened(classes As IEnumerable(Of ClassesNotas)) As IEnumerable(Of String)
            If classes Is Nothing Then Return Enumerable.Empty(Of String)()
            Return classes.Take(2).SelectMany(Function(c) c.Gama).ToList()
        End Function

        ''' <summary>The grades of the positive bands (the third on).</summary>
        Public Shared Function GetPositivasFlattened(classes As IEnumerable(Of ClassesNotas)) As IEnumerable(Of String)
            If classes Is Nothing Then Return Enumerable.Empty(Of String)()
            Return classes.Skip(2).SelectMany(Function(c) c.Gama).ToList()
        End Function

    End Class

    ''' <summary>Hands out the letters of the items (alíneas) of a report, in order: "a)", "b)", ...</summary>
    Public Class AlineasHelper
        Private _proxima As Integer

        Public Function GetNextAlinea() As String
            Dim n = _proxima
            _proxima += 1
            Dim letras = ""
            Do
                letras = ChrW(AscW("a"c) + n Mod 26) & letras
                n = n \ 26 - 1
            Loop While n >= 0
            Return letras & ")"
        End Function
    End Class

    ''' <summary>The disciplinary measures applied to students (table accaodisciplinar).</summary>
    Public Class AccoesDisciplinaresService

        ''' <summary>Of the given students of the class, those with a disciplinary measure dated between the dates (in the application's records).</summary>
        Public Function GetIdsAlunosComRegistosDisciplinaresDataMedida(idTurma As Integer, app As InovarMais.Core.Shared.AppItem, idsAlunos As List(Of Integer), inicio As Date, fim As Date) As List(Of Integer)
            If idsAlunos Is Nothing OrElse idsAlunos.Count = 0 Then Return New List(Of Integer)
            Return Db.Ints("SELECT DISTINCT fk_aluno FROM accaodisciplinar WHERE fk_turma = @t AND app = @a AND fk_aluno = ANY(@ids) AND datamedida BETWEEN @i AND @f ORDER BY fk_aluno",
                           "t", idTurma, "a", CInt(app), "ids", idsAlunos.ToArray(), "i", inicio, "f", fim)
        End Function

    End Class

    ''' <summary>
    ''' The forecast of which students of a class will not pass the year, from their grades of the
    ''' period in the warehouse (dw_matricula, dw_nota): in secondary, a student with negative grades
    ''' (under 9.5) in more than two subjects; in basic, in three or more subjects (under 2.5). The
    ''' moral and religious education subjects (dw_disciplina_moral) do not count.
    ''' </summary>
    Public Class CalculoAverbamentoEstatistico

        ''' <summary>Each student of the class (by number) and whether he will not pass.</summary>
        Public Function Calcular(idTurma As Integer, periodo As Integer, secundario As Boolean) As Dictionary(Of Integer, Boolean)
            Dim limite = If(secundario, 9.5, 2.5)
            Dim dt = Db.Q("SELECT a.numero, n.disciplina, n.valor FROM dw_matricula m JOIN dw_aluno a ON a.id = m.id_aluno " &
                          "LEFT JOIN dw_nota n ON n.id_matricula = m.id AND n.periodo = @p AND NOT n.alinea " &
                          "AND n.disciplina NOT IN (SELECT nome FROM dw_disciplina_moral) WHERE m.id_turma = @t",
                          "p", periodo, "t", CStr(idTurma))
            Dim r As New Dictionary(Of Integer, Boolean)
            For Each g In dt.Rows.Cast(Of DataRow)().GroupBy(Function(x) Db.Str(x, "numero"))
                Dim numero As Integer
                If Not Integer.TryParse(g.Key.Trim(), numero) Then Continue For
                Dim negativas = g.Where(Function(x) Db.Str(x, "disciplina") <> "").
                    Select(Function(x)
                               Dim v As Double
                               Return If(Double.TryParse(Db.Str(x, "valor").Trim().Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v), CType(v, Double?), Nothing)
                           End Function).Count(Function(v) v.HasValue AndAlso v.Value < limite)
                r(numero) = If(secundario, negativas > 2, negativas >= 3)
            Next
            Return r
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class TurmaService

        ''' <summary>True when the class has a behaviour configuration among its extra data.</summary>
        Public Function TurmaTemConfigComportamento(idTurma As Integer) As Boolean
            Return New DadosExtraTurmaService().Exists(idTurma, IDadosExtraTurmaService.Key.ConfigComportamento)
        End Function

        ''' <summary>The name of the class delegate (turma.fk_delegado, an enrolment); "" when none.</summary>
        Public Function DaNomeDelegadoDeTurma(idTurma As Integer) As String
            Return NomeAlunoCargoTurma("fk_delegado", idTurma)
        End Function

        ''' <summary>The name of the class sub-delegate (turma.fk_subdelegado, an enrolment); "" when none.</summary>
        Public Function DaNomeSubDelegadoDeTurma(idTurma As Integer) As String
            Return NomeAlunoCargoTurma("fk_subdelegado", idTurma)
        End Function

        Private Function NomeAlunoCargoTurma(coluna As String, idTurma As Integer) As String
            Dim o = Db.S("SELECT i.nome FROM turma t JOIN matricula m ON m.pk_matricula = t." & coluna & " JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE t.pk_turma = @t", "t", idTurma)
            Return If(o Is Nothing, "", CStr(o))
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class UtilService

        ''' <summary>The whole number of a text or number; 0 when it is none.</summary>
        Public Function CInteger(valor As Object) As Integer
            Return InovarMais.Core.Extensions.StringExtensions.CInteger(valor, 0)
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    ''' <summary>A student of an end-of-period list: enrolment, school, class, name, process number and order in the class.</summary>
    Partial Public Class DTOFinalPeriodoAluno
        Public Property PK_Matricula As Integer
        Public Property Escola As String = ""
        Public Property Turma As String = ""
        Public Property Aluno As String = ""
        Public Property Processo As Integer
        Public Property OrdemNaTurma As Integer
    End Class

End Namespace

Namespace InovarProfissionalDAL.DALDTOs

    ''' <summary>The absence limit of a module of a subject of a professional class.</summary>
    Partial Public Class DTOMaximoFaltasModulo
        Public Property PK_MatrizCurricular As Integer
        Public Property Nome_Disciplina As String = ""
        Public Property Codigo_Modulo As String = ""
        Public Property Maximo_Faltas As Integer
    End Class

End Namespace

Namespace InovarProfissionalDAL.DAL

    Partial Public Class CursoService

        ''' <summary>
        ''' The classes of the course at the school in the school year, one per curricular year
        ''' (by fk_ano), always three: a year without a class gives 0.
        ''' </summary>
        Public Function DaLista3TurmasDoCurso(anoLectivo As Integer, idEscola As Integer, idCurso As Integer) As List(Of Integer)
            Dim l = PInts("SELECT pk_turma FROM turma WHERE anolectivo = @a AND fk_escola = @e AND fk_curso = @c ORDER BY fk_ano, designacao", "a", anoLectivo, "e", idEscola, "c", idCurso)
            While l.Count < 3
                l.Add(0)
            End While
            Return l
        End Function

        ''' <summary>
        ''' The absence limit of each module of the class's subjects: 10% of the module's hours
        ''' (rounded up), counted in hours when the lessons are summarised by start and end time,
        ''' else in 50-minute lessons. With soComModulos only modules given to the class.
        ''' </summary>
        Public Function GetMaximoFaltasMXTurmaModulos(idTurma As Integer, anoLectivo As Integer, soComModulos As Boolean, sumariosPorHoraInicioFim As Boolean) As List(Of InovarProfissionalDAL.DALDTOs.DTOMaximoFaltasModulo)
            Dim dt = PQ("SELECT mc.pk_matrizcurricular, coalesce(d.nomeextenso, '') AS nomeextenso, coalesce(m.codigo, '') AS codigo, coalesce(m.cargahoraria, 0) AS cargahoraria " &
                        "FROM turma t JOIN ofertacurricular oc ON oc.fk_turma = t.pk_turma JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                        "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                        "LEFT JOIN distribuicaomodulo dm ON dm.fk_ofertacurricular = oc.pk_ofertacurricular LEFT JOIN modulocurricular m ON m.pk_modulocurricular = dm.fk_modulocurricular " &
                        "WHERE t.pk_turma = @t AND t.anolectivo = @a ORDER BY mc.ordem, d.nomeextenso, dm.ordem", "t", idTurma, "a", anoLectivo)
            Dim r As New List(Of InovarProfissionalDAL.DALDTOs.DTOMaximoFaltasModulo)
            For Each row As DataRow In dt.Rows
                Dim codigo = RS(row, "codigo")
                If soComModulos AndAlso codigo = "" Then Continue For
                Dim horas = RD(row, "cargahoraria")
                Dim unidades = If(sumariosPorHoraInicioFim, horas, horas * 60 / 50)
                r.Add(New InovarProfissionalDAL.DALDTOs.DTOMaximoFaltasModulo With {
                      .PK_MatrizCurricular = RI(row, "pk_matrizcurricular"), .Nome_Disciplina = RS(row, "nomeextenso"), .Codigo_Modulo = codigo,
                      .Maximo_Faltas = CInt(Math.Ceiling(unidades * 0.1 - 0.000001))})
            Next
            Return r
        End Function

    End Class

End Namespace
