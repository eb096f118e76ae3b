Imports InovarMais.Core.Shared

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>
    ''' The class's periodic evaluation sheet (EB152): one row per pupil, one grade column per
    ''' subject of the class (and, when asked, the pupil's absences and annotations of the term).
    ''' </summary>
    Partial Public Class EB152

        ''' <summary>Which absence columns the sheet shows: justified and unjustified apart (Primeiro) or their total.</summary>
        Public Enum ConfiguracaoColunas
            ''' <summary>
            ''' In Pauta only Primeiro splits the absences into FJ and FI; Nenhuma and Segundo both
            ''' give the single total column FT.
            ''' </summary>
            Nenhuma = 0
            Primeiro = 1
            Segundo = 2
        End Enum

        Partial Public Class Input
            Public Property Id As String = ""
            Public Property Periodo As Integer
            ''' <summary>The whole year: every term's grade, the last recorded one printed.</summary>
            Public Property TodoAno As Boolean
            Public Property DescricaoPeriodo As String = ""
            Public Property TurmaId As Integer
            Public Property ComAvaliacoesDeOutrosAnos As Boolean
            Public Property ComAverbamento As Boolean
            ''' <summary>
            ''' The default gives one FT column with justified plus unjustified absences.
            ''' </summary>
            Public Property ComFaltasEm As ConfiguracaoColunas = ConfiguracaoColunas.Segundo
            Public Property ContentType As DownloadContentType = DownloadContentType.PDF
            ''' <summary>
            ''' Alone decides whether any absence column exists; ComFaltasEm only chooses their
            ''' layout.
            ''' </summary>
            Public Property MostrarFaltas As Boolean
        End Class

        ''' <summary>The sheet of a CEF class, by the terms or semesters of its organisation (Momento).</summary>
        Partial Public Class InputCEF
            Inherits Input
            Public Property Momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo
        End Class

        ''' <summary>The sheet of a class of the regular teaching.</summary>
        Public Function Listar(p As Input) As Telerik.Reporting.Report
            Return Pauta(p, "Pauta de Avaliação Periódica", Nothing)
        End Function

        ''' <summary>The sheet of a vocational class of the regular school (absences counted per subject).</summary>
        Public Function ListarProfissionalizante(p As Input) As Telerik.Reporting.Report
            ' Builds the same sheet as Listar; only the title differs.
            Return Pauta(p, "Pauta de Avaliação Periódica (Faltas por módulo)", Nothing)
        End Function

        ''' <summary>The sheet of a CEF class for the term or semester chosen.</summary>
        Public Function ListarCEF(p As InputCEF) As Telerik.Reporting.Report
            Return Pauta(p, "Pauta de Avaliação Periódica (CEF)", p.Momento)
        End Function

        ''' <summary>
        ''' Reads the class's subjects and pupils, then grades, absences, other grades and
        ''' annotations, each into a dictionary keyed by enrolment. It then fills one row per pupil.
        ''' </summary>
        Private Function Pauta(p As Input, titulo As String, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo) As Telerik.Reporting.Report
            Dim ts As New TurmaService
            ' Duplicate subjects are skipped when the columns are built.
            Dim disciplinas = ts.DaListaDisciplinasTurma(p.TurmaId, True)
            Dim alunos = Db.Q("SELECT m.pk_matricula, coalesce(m.numeroordemturma, 0) AS numero, coalesce(a.numeroprocesso, 0) AS processo, coalesce(a.nome, '') AS nome " &
                              "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, a.nome", "t", p.TurmaId)
            ' The enrolment ids of the class, used as @m by every later query.
            Dim mats = Db.Arr(alunos.Rows.Cast(Of DataRow)().Select(Function(r) Db.I(r, "pk_matricula")))
            Dim filtroPeriodo As String
            If momento IsNot Nothing Then
                filtroPeriodo = "ad.fk_organizacaoperiodo = @p"
            ElseIf p.TodoAno Then
                filtroPeriodo = "ad.periodo <= @p"
            Else
                filtroPeriodo = "ad.periodo = @p"
            End If
            Dim per = If(momento IsNot Nothing, momento.Id, If(p.TodoAno, Integer.MaxValue, p.Periodo))
            ' DISTINCT ON keeps, per enrolment and subject, the grade of the latest term and then
            ' the highest id; interim grades are excluded. The result is one row per pair, so
            ' ToDictionary never meets a duplicate key such as "120|7".
            Dim notas = Db.Q("SELECT DISTINCT ON (ad.fk_matricula, ad.fk_disciplina) ad.fk_matricula, ad.fk_disciplina, coalesce(ad.nota, '') AS nota FROM avaliacaodisciplina ad " &
                             "WHERE ad.fk_matricula = ANY(@m) AND NOT coalesce(ad.intercalar, false) AND " & filtroPeriodo & " ORDER BY ad.fk_matricula, ad.fk_disciplina, ad.periodo DESC, ad.pk_avaliacaodisciplina DESC",
                             "m", mats, "p", per).Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "fk_matricula") & "|" & Db.I(r, "fk_disciplina"), Function(r) Db.Str(r, "nota"))

            Dim dt As New DataTable("Pauta")
            dt.Columns.Add("Numero", GetType(Integer))
            dt.Columns.Add("Processo", GetType(Integer))
            dt.Columns.Add("Nome", GetType(String))
            Dim colunas As New Dictionary(Of Integer, String)
            For Each dsc In disciplinas
                If colunas.ContainsKey(dsc.PK_Disciplina) Then Continue For
                ' A subject without an abbreviation is titled "Disciplina " plus its id.
                Dim nome = If(String.IsNullOrEmpty(dsc.Abreviatura), "Disciplina " & dsc.PK_Disciplina, dsc.Abreviatura)
                ' Column names must be unique, so a clash gets "*" appended until it is free. Two
                ' subjects "EV" become "EV" and "EV*".
                While dt.Columns.Contains(nome)
                    nome &= "*"
                End While
                colunas(dsc.PK_Disciplina) = nome
                dt.Columns.Add(nome, GetType(String))
            Next
            If p.MostrarFaltas Then
                If p.ComFaltasEm = ConfiguracaoColunas.Primeiro Then
                    dt.Columns.Add("FJ", GetType(Integer))
                    dt.Columns.Add("FI", GetType(Integer))
                Else
                    dt.Columns.Add("FT", GetType(Integer))
                End If
            End If
            If p.ComAvaliacoesDeOutrosAnos Then dt.Columns.Add("OutrosAnos", GetType(String))
            If p.ComAverbamento Then dt.Columns.Add("Averbamentos", GetType(String))

            Dim faltas As New Dictionary(Of String, Integer)
            If p.MostrarFaltas Then
                ' The term's dates: those of the organisation's term, else those of the school year's term p (anolectivo.p1..p3), else the whole year.
                Dim ini = Date.MinValue, fim = Date.MaxValue
                If momento IsNot Nothing Then
                    ' An organisation period with no end date (MinValue) is treated as open-ended.
                    ini = momento.Inicio : fim = If(momento.Fim = Date.MinValue, Date.MaxValue, momento.Fim)
                ElseIf Not p.TodoAno AndAlso p.Periodo >= 1 AndAlso p.Periodo <= 3 Then
                    ' The column names p1 to p3 are built from Periodo, which the check above
                    ' limits to 1 to 3. The latest anolectivo row of the class's year is used.
                    Dim al = Db.Q("SELECT p" & p.Periodo & "datainicio AS ini, p" & p.Periodo & "datafim AS fim FROM anolectivo WHERE ano = (SELECT anolectivo FROM turma WHERE pk_turma = @t) " &
                                  "ORDER BY pk_anolectivo DESC LIMIT 1", "t", p.TurmaId)
                    If al.Rows.Count > 0 Then
                        If Db.DN(al.Rows(0), "ini").HasValue Then ini = Db.DN(al.Rows(0), "ini").Value
                        If Db.DN(al.Rows(0), "fim").HasValue Then fim = Db.DN(al.Rows(0), "fim").Value
                    End If
                End If
                ' BETWEEN on dates is inclusive at both ends. A null tempos counts as 1. Rows are
                ' grouped per enrolment and kind, giving keys like "120|FJ".
                For Each r As DataRow In Db.Q("SELECT f.fk_matricula, CASE WHEN coalesce(f.justificada, false) THEN 'FJ' ELSE 'FI' END AS tipo, sum(coalesce(f.tempos, 1))::int AS n " &
                                              "FROM faltaaluno f WHERE f.fk_matricula = ANY(@m) AND f.data BETWEEN @i AND @f GROUP BY 1, 2", "m", mats, "i", ini.Date, "f", fim.Date).Rows
                    faltas(Db.I(r, "fk_matricula") & "|" & Db.Str(r, "tipo")) = CInt(r("n"))
                Next
            End If
            Dim outros As New Dictionary(Of Integer, String)
            If p.ComAvaliacoesDeOutrosAnos Then
                ' Grades in subjects outside the class's offer, listed per pupil as "subject:
                ' grade; …" and filtered by the same term rule as the main grades.
                Dim oferecidas = Db.Arr(disciplinas.Select(Function(d) d.PK_Disciplina))
                For Each r As DataRow In Db.Q("SELECT ad.fk_matricula, string_agg(coalesce(d.nomereduzido, d.nomeextenso, '') || ': ' || coalesce(ad.nota, ''), '; ' ORDER BY d.nomeextenso) AS texto " &
                                              "FROM avaliacaodisciplina ad JOIN disciplina d ON d.pk_disciplina = ad.fk_disciplina WHERE ad.fk_matricula = ANY(@m) AND NOT (ad.fk_disciplina = ANY(@o)) " &
                                              "AND " & filtroPeriodo & " GROUP BY ad.fk_matricula", "m", mats, "o", oferecidas, "p", per).Rows
                    outros(Db.I(r, "fk_matricula")) = Db.Str(r, "texto")
                Next
            End If
            Dim averb As New Dictionary(Of Integer, String)
            If p.ComAverbamento Then
                For Each r As DataRow In Db.Q("SELECT fk_matricula, string_agg(coalesce(descricao, ''), '; ' ORDER BY data, pk_averbamento) AS texto FROM averbamento " &
                                              "WHERE fk_matricula = ANY(@m) AND (@t OR periodo = @p) GROUP BY fk_matricula", "m", mats, "t", p.TodoAno OrElse momento IsNot Nothing, "p", p.Periodo).Rows
                    averb(Db.I(r, "fk_matricula")) = Db.Str(r, "texto")
                Next
            End If

            ' Every pupil gets a row, even one with no grades; missing values print as "" or 0.
            For Each a As DataRow In alunos.Rows
                Dim pkM = Db.I(a, "pk_matricula")
                Dim linha = dt.NewRow()
                linha("Numero") = Db.I(a, "numero")
                linha("Processo") = Db.I(a, "processo")
                linha("Nome") = Db.Str(a, "nome")
                For Each c In colunas
                    Dim n As String = ""
                    notas.TryGetValue(pkM & "|" & c.Key, n)
                    ' Guards against a null grade being written to the cell.
                    linha(c.Value) = If(n, "")
                Next
                If p.MostrarFaltas Then
                    ' A pupil with no absences of a kind gets 0 there.
                    Dim fj = If(faltas.ContainsKey(pkM & "|FJ"), faltas(pkM & "|FJ"), 0)
                    Dim fi = If(faltas.ContainsKey(pkM & "|FI"), faltas(pkM & "|FI"), 0)
                    If p.ComFaltasEm = ConfiguracaoColunas.Primeiro Then
                        linha("FJ") = fj
                        linha("FI") = fi
                    Else
                        linha("FT") = fj + fi
                    End If
                End If
                If p.ComAvaliacoesDeOutrosAnos Then linha("OutrosAnos") = If(outros.ContainsKey(pkM), outros(pkM), "")
                If p.ComAverbamento Then linha("Averbamentos") = If(averb.ContainsKey(pkM), averb(pkM), "")
                dt.Rows.Add(linha)
            Next

            ' The report name is the Id given, else "EB152". The sheet prints landscape for the
            ' subject columns.
            Dim rpt As New Telerik.Reporting.Report With {.Name = If(String.IsNullOrEmpty(p.Id), "EB152", p.Id), .DocumentName = titulo}
            rpt.PageSettings.Landscape = True
            rpt.ReportParameters("Turma").Value = ts.DaNomeTurmaComAno(p.TurmaId, True)
            rpt.ReportParameters("Periodo").Value = If(momento IsNot Nothing, momento.Designacao, p.DescricaoPeriodo)
            ' The class's school year as an integer text, "0" when it has none.
            rpt.ReportParameters("AnoLetivo").Value = Db.Int("SELECT coalesce(anolectivo, 0) FROM turma WHERE pk_turma = @t", "t", p.TurmaId).ToString()
            rpt.DataSource = dt
            Return rpt
        End Function

    End Class

    Partial Public Class EB113

        ''' <summary>What the behaviour records are printed from.</summary>
        Partial Public Class Input
            Public Property Formato As DownloadContentType = DownloadContentType.PDF
            Public Property NomeReduzidoRelatorio As String = ""
            ''' <summary>
            ''' Only the date part counts: records from the whole start day to the whole end day are
            ''' taken.
            ''' </summary>
            Public Property dataInicio As Date
            Public Property dataTermo As Date
            Public Property ComComportamentos As Boolean
            Public Property anoLetivo As Integer
            Public Property pksturmas As IEnumerable(Of Integer)
            ''' <summary>
            ''' A grade with IdTurma 0 applies to every class; otherwise it applies only to its own
            ''' class.
            ''' </summary>
            Public Property Graus As New List(Of Grau)
        End Class

        ''' <summary>The behaviour records of the classes between the dates, with their grade (only the grades chosen, when any).</summary>
        Public Function PrintComComportamento(p As Input, app As AppItem) As Telerik.Reporting.Report
            ' Prints a Grau column and filters by the grades chosen; PrintSemComportamento does
            ' neither.
            Return Registos(p, app, True)
        End Function

        ''' <summary>The behaviour records of the classes between the dates, without grades.</summary>
        Public Function PrintSemComportamento(p As Input, app As AppItem) As Telerik.Reporting.Report
            Return Registos(p, app, False)
        End Function

        Private Function Registos(p As Input, app As AppItem, comGraus As Boolean) As Telerik.Reporting.Report
            ' The prefix applies to comportamento and matricula only; identaluno and professor are
            ' read unprefixed.
            Dim e = If(app = AppItem.Profissional, "profissional.", "")
            ' A record's class is its own, else its enrolment's class. Rows come ordered by class,
            ' date and class number.
            Dim linhas = Db.Q("SELECT c.fk_turma, c.data, coalesce(c.grau, 0) AS grau, coalesce(c.descricao, '') AS descricao, coalesce(m.numeroordemturma, 0) AS numero, " &
                              "coalesce(a.nome, '') AS aluno, coalesce(pr.nome, '') AS professor " &
                              "FROM " & e & "comportamento c JOIN " & e & "matricula m ON m.pk_matricula = c.fk_matricula JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                              "LEFT JOIN professor pr ON pr.pk_professor = c.fk_professor " &
                              "WHERE coalesce(c.fk_turma, m.fk_turma) = ANY(@t) AND c.data::date BETWEEN @i AND @f ORDER BY c.fk_turma, c.data, m.numeroordemturma",
                              "t", Db.Arr(p.pksturmas), "i", p.dataInicio.Date, "f", p.dataTermo.Date)
            Dim graus = If(p.Graus, New List(Of Grau))
            Dim dt As New DataTable("Comportamentos")
            dt.Columns.Add("Turma", GetType(String))
            dt.Columns.Add("Data", GetType(String))
            dt.Columns.Add("Numero", GetType(Integer))
            dt.Columns.Add("Aluno", GetType(String))
            dt.Columns.Add("Professor", GetType(String))
            If comGraus Then dt.Columns.Add("Grau", GetType(String))
            dt.Columns.Add("Descricao", GetType(String))
            Dim nomes As New Dictionary(Of Integer, String)
            Dim ts As New TurmaService
            For Each r As DataRow In linhas.Rows
                Dim t = Db.I(r, "fk_turma")
                Dim g = Db.I(r, "grau")
                ' The grades that apply to this record's class: the general ones plus those of
                ' class t.
                Dim grauTurma = graus.Where(Function(x) x.IdTurma = 0 OrElse x.IdTurma = t).ToList()
                ' Filtering happens only with grades and when some grade applies to the class.
                ' With grades 1 and 3 chosen, a record of grade 2 is skipped; with none chosen,
                ' every record is kept.
                If comGraus AndAlso grauTurma.Count > 0 AndAlso Not grauTurma.Any(Function(x) x.Grau = g) Then Continue For
                ' Each class name is looked up once and cached. In the professional app it is the
                ' designacao, or "" when missing.
                If Not nomes.ContainsKey(t) Then nomes(t) = If(app = AppItem.Profissional, CStr(If(Db.S("SELECT designacao FROM profissional.turma WHERE pk_turma = @t", "t", t), "")), ts.DaNomeTurmaComAno(t, True))
                Dim linha = dt.NewRow()
                linha("Turma") = nomes(t)
                linha("Data") = Db.D(r, "data").ToString("dd-MM-yyyy")
                linha("Numero") = Db.I(r, "numero")
                linha("Aluno") = Db.Str(r, "aluno")
                linha("Professor") = Db.Str(r, "professor")
                If comGraus Then
                    Dim gr = grauTurma.FirstOrDefault(Function(x) x.Grau = g)
                    ' Prints the matching grade's description, else the grade number, with 0 left
                    ' blank.
                    linha("Grau") = If(gr Is Nothing, If(g = 0, "", g.ToString()), gr.Descricao)
                End If
                linha("Descricao") = Db.Str(r, "descricao")
                dt.Rows.Add(linha)
            Next
            Dim rpt As New Telerik.Reporting.Report With {.Name = If(String.IsNullOrEmpty(p.NomeReduzidoRelatorio), "EB113", p.NomeReduzidoRelatorio),
                                                          .DocumentName = "Registo de comportamentos dos alunos por turma"}
            ' The period is printed as dd-MM-yyyy for both dates.
            rpt.ReportParameters("DataInicio").Value = p.dataInicio.ToString("dd-MM-yyyy")
            rpt.ReportParameters("DataTermo").Value = p.dataTermo.ToString("dd-MM-yyyy")
            rpt.DataSource = dt
            Return rpt
        End Function

    End Class

End Namespace
