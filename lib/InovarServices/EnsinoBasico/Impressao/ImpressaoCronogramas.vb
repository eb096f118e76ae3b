Imports InovarMais.Core.Shared

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The lessons planned and given, shared by the schedules (EB175, EB178, EB178b).</summary>
    Friend NotInheritable Class AulasDadas
        ''' <summary>
        ''' The private constructor prevents instances. The class is used only through its shared
        ''' helpers.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The lessons given (sumario of the timetable's lessons) of the classes given, per class,
        ''' subject and module (0: none): a count, or hours when porHoras (from the lessons' start
        ''' and end, 50 minutes when unknown).
        ''' </summary>
        Friend Shared Function Dadas(pksTurma As IEnumerable(Of Integer), porHoras As Boolean) As Dictionary(Of String, Double)
            ' Keys each result "turma|disciplina|modulo", with 0 for summaries without a module.
            ' GROUP BY makes every key unique, which ToDictionary requires. In hour mode each
            ' summary adds end minus start in minutes, or 50 when either time is empty or null,
            ' and the total is divided by 60. For example, two 08:00–08:50 lessons plus one
            ' without times give 150 / 60 = 2.5. There is no date filter, so every summary of the
            ' classes counts.
            Return Db.Q("SELECT h.fk_turma, h.fk_disciplina, coalesce(s.fk_modulomatrizcurricular, 0) AS modulo, " &
                        "CASE WHEN @h THEN sum(coalesce(extract(epoch FROM (nullif(h.horatermo, '')::time - nullif(h.horainicio, '')::time)) / 60, 50)) / 60 ELSE count(*) END::float8 AS dadas " &
                        "FROM sumario s JOIN horario h ON h.pk_horario = s.fk_horario WHERE h.fk_turma = ANY(@t) GROUP BY 1, 2, 3", "t", Db.Arr(pksTurma), "h", porHoras) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "fk_turma") & "|" & Db.I(r, "fk_disciplina") & "|" & Db.I(r, "modulo"), Function(r) CDbl(r("dadas")))
        End Function

        ''' <summary>
        ''' Returns 0 for any combination that has no lesson given.
        ''' </summary>
        Friend Shared Function Valor(d As Dictionary(Of String, Double), chave As String) As Double
            Return If(d.ContainsKey(chave), d(chave), 0)
        End Function

        ''' <summary>
        ''' Builds an unsaved report with only a name, a document name and the table as its data. It
        ''' adds no parameters.
        ''' </summary>
        Friend Shared Function Relatorio(nome As String, titulo As String, dt As DataTable) As Telerik.Reporting.Report
            Return New Telerik.Reporting.Report With {.Name = nome, .DocumentName = titulo, .DataSource = dt}
        End Function
    End Class

    ''' <summary>The schedule of the subjects of classes (EB178): lessons planned (aulasturma) and given per subject.</summary>
    Partial Public Class EB178

        Partial Public Class Input
            Public Property ContentType As DownloadContentType = DownloadContentType.PDF
            ''' <summary>
            ''' When it is empty, Listar uses "EB178" as the report's name.
            ''' </summary>
            Public Property Id As String = ""
            ''' <summary>
            ''' Defaults to an empty list. Listar also turns Nothing into an empty list.
            ''' </summary>
            Public Property TurmasId As IEnumerable(Of Integer) = New List(Of Integer)
            ''' <summary>
            ''' True counts hours from each lesson's start and end instead of counting summaries.
            ''' </summary>
            Public Property CalculaContagemPelasHoras As Boolean
        End Class

        ''' <summary>Turma, Disciplina, Previstas, Dadas, Diferenca (given minus planned) for each subject offered to the classes.</summary>
        Public Function Listar(p As Input) As Telerik.Reporting.Report
            Dim turmas = Db.Arr(If(p.TurmasId, New List(Of Integer)))
            Dim dadas = AulasDadas.Dadas(turmas, p.CalculaContagemPelasHoras)
            Dim dt As New DataTable("EB178")
            dt.Columns.Add("Turma", GetType(String))
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Previstas", GetType(Double))
            dt.Columns.Add("Dadas", GetType(Double))
            dt.Columns.Add("Diferenca", GetType(Double))
            ' Returns one row per subject in each class's curricular offer. Previstas is the sum
            ' of aulasturma for that class and subject, or 0 when there is none. Rows are ordered
            ' by class name, then the matrix order, then the subject name.
            For Each r As DataRow In Db.Q("SELECT oc.fk_turma, mc.fk_disciplina, trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS turma, " &
                                          "coalesce(d.nomeextenso, '') AS disciplina, coalesce((SELECT sum(a.previstas) FROM aulasturma a WHERE a.fk_turma = oc.fk_turma AND a.fk_disciplina = mc.fk_disciplina), 0)::float8 AS previstas " &
                                          "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                          "JOIN turma t ON t.pk_turma = oc.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano WHERE oc.fk_turma = ANY(@t) ORDER BY 3, mc.ordem, 4", "t", turmas).Rows
                ' The trailing "|" keeps the prefix "12|3|" from matching keys of subject 30.
                ' Summing every module key, including module 0, gives the subject's total given.
                ' For example, "12|3|0" = 4 and "12|3|7" = 6 give 10.
                Dim k = Db.I(r, "fk_turma") & "|" & Db.I(r, "fk_disciplina") & "|"
                Dim dd = dadas.Where(Function(x) x.Key.StartsWith(k)).Sum(Function(x) x.Value)
                Dim prev = CDbl(r("previstas"))
                ' Only the given value and the difference are rounded. For example, 10 planned and
                ' 8.5 given give a Diferenca of -1.5.
                dt.Rows.Add(Db.Str(r, "turma"), Db.Str(r, "disciplina"), prev, Math.Round(dd, 2), Math.Round(dd - prev, 2))
            Next
            Return AulasDadas.Relatorio(If(String.IsNullOrEmpty(p.Id), "EB178", p.Id), "Cronograma (Apenas Disciplinas)", dt)
        End Function

    End Class

    ''' <summary>The schedule of the modules of a class's subjects (EB178b).</summary>
    Partial Public Class EB178b

        Partial Public Class Input
            Public Property ContentType As DownloadContentType = DownloadContentType.PDF
            Public Property Id As String = ""
            ''' <summary>
            ''' When true, the subject id is replaced by 0, which turns off the subject filter in
            ''' AulasDadasPorModulo.Tabela.
            ''' </summary>
            Public Property Config_TodasAsDisciplinasDaTurma As Boolean
            Public Property DisciplinaId As Integer
            ''' <summary>
            ''' A value of 0 turns off the curricular group filter.
            ''' </summary>
            Public Property GrupoOpcaoDisciplinarId As Integer
            Public Property TurmaId As Integer
            Public Property CalculaContagemPelasHoras As Boolean
        End Class

        ''' <summary>
        ''' For the subject given (or all the class's subjects): Disciplina, Modulo, Previstas (the
        ''' module's hours for the class's year, distribuicaomodulomatriz), Dadas, Diferenca.
        ''' </summary>
        Public Function Listar(p As Input) As Telerik.Reporting.Report
            ' Passes the single class as a list. The counting mode follows the Input, and the
            ' default report name is EB178b.
            Return AulasDadasPorModulo.Tabela(New List(Of Integer) From {p.TurmaId}, If(p.Config_TodasAsDisciplinasDaTurma, 0, p.DisciplinaId), p.GrupoOpcaoDisciplinarId,
                                              p.CalculaContagemPelasHoras, If(String.IsNullOrEmpty(p.Id), "EB178b", p.Id), "Cronograma")
        End Function

    End Class

    ''' <summary>The hours planned and given per module of the classes (EB175).</summary>
    Partial Public Class EB175

        Partial Public Class Input
            Public Property ContentType As DownloadContentType = DownloadContentType.PDF
            Public Property Id As String = ""
            Public Property TurmasId As IEnumerable(Of Integer) = New List(Of Integer)
        End Class

        ''' <summary>For each module of the subjects of the classes: Turma, Disciplina, Modulo, Previstas (hours), Dadas (hours), Diferenca.</summary>
        Public Function Listar(p As Input) As Telerik.Reporting.Report
            ' EB175 always counts in hours and passes 0 for both the subject and the group, so no
            ' filter is applied. Nothing in TurmasId becomes an empty list.
            Return AulasDadasPorModulo.Tabela(If(p.TurmasId, New List(Of Integer)).ToList(), 0, 0, True, If(String.IsNullOrEmpty(p.Id), "EB175", p.Id),
                                              "Mapa comparativo de horas previstas/lecionadas por módulo")
        End Function

    End Class

    ''' <summary>
    ''' Builds the per-module table shared by EB175 and EB178b, matching each module's planned load
    ''' against the lessons given from AulasDadas.
    ''' </summary>
    Friend NotInheritable Class AulasDadasPorModulo
        Private Sub New()
        End Sub

        Friend Shared Function Tabela(turmas As List(Of Integer), pkDisciplina As Integer, pkGrupo As Integer, porHoras As Boolean, nome As String, titulo As String) As Telerik.Reporting.Report
            Dim dadas = AulasDadas.Dadas(turmas, porHoras)
            Dim dt As New DataTable(nome)
            dt.Columns.Add("Turma", GetType(String))
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Modulo", GetType(String))
            dt.Columns.Add("Previstas", GetType(Double))
            dt.Columns.Add("Dadas", GetType(Double))
            dt.Columns.Add("Diferenca", GetType(Double))
            ' Returns one row per module of each offered subject's matrix, keeping modules with no
            ' year or with the class's year. Previstas sums the module's cargahoraria distribution
            ' rows, or 0 when there are none. The module label is its cod, or its number, followed
            ' by its designation. Rows are ordered by class, the matrix order, the subject and the
            ' module number.
            For Each r As DataRow In Db.Q("SELECT oc.fk_turma, mc.fk_disciplina, mm.pk_modulomatrizcurricular, trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS turma, " &
                                          "coalesce(d.nomeextenso, '') AS disciplina, trim(coalesce(nullif(mm.cod, ''), mm.numero::varchar, '') || ' ' || coalesce(mm.designacao, '')) AS modulo, " &
                                          "coalesce((SELECT sum(dm.cargahoraria) FROM distribuicaomodulomatriz dm WHERE dm.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular), 0)::float8 AS previstas " &
                                          "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                          "JOIN modulomatrizcurricular mm ON mm.fk_matrizcurricular = mc.pk_matrizcurricular JOIN turma t ON t.pk_turma = oc.fk_turma " &
                                          "LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano WHERE oc.fk_turma = ANY(@t) AND (@d = 0 OR mc.fk_disciplina = @d) " &
                                          "AND (@g = 0 OR mc.fk_grupoopcaodisciplinar = @g) AND (mm.ano IS NULL OR mm.ano = t.fk_ano) ORDER BY 4, mc.ordem, 5, mm.numero",
                                          "t", Db.Arr(turmas), "d", pkDisciplina, "g", pkGrupo).Rows
                ' The key includes the module id, so summaries without a module (key ending in
                ' "|0") never match a row here and are left out of Dadas.
                Dim dd = AulasDadas.Valor(dadas, Db.I(r, "fk_turma") & "|" & Db.I(r, "fk_disciplina") & "|" & Db.I(r, "pk_modulomatrizcurricular"))
                Dim prev = CDbl(r("previstas"))
                ' Rounds the given value and the difference to two places, as EB178 does.
                ' Previstas is left as summed.
                dt.Rows.Add(Db.Str(r, "turma"), Db.Str(r, "disciplina"), Db.Str(r, "modulo"), prev, Math.Round(dd, 2), Math.Round(dd - prev, 2))
            Next
            Return AulasDadas.Relatorio(nome, titulo, dt)
        End Function
    End Class

End Namespace
