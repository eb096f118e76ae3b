Imports InovarMais.Core.Shared

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The activities and roles (non-teaching activities) of teachers (EB196).</summary>
    Partial Public Class EB196

        ''' <summary>
        ''' Imprime fills its query and the AnoLetivo parameter from AnoLetivo and FK_Professores.
        ''' </summary>
        Public Class Input
            ''' <summary>
            ''' The first calendar year of the school year. The report shows it as N/N+1.
            ''' </summary>
            Public Property AnoLetivo As Integer
            ''' <summary>
            ''' Starts as an empty list rather than Nothing, so an Input with no teachers still
            ''' passes an empty array to the query.
            ''' </summary>
            Public Property FK_Professores As New List(Of Integer)
            Public Property Formato As DownloadContentType = DownloadContentType.PDF
            Public Property UsaProfissional As Boolean
            Public Property AnoLectivo123 As Boolean
        End Class

        ''' <summary>
        ''' Per teacher given, the roles assigned to him in the school year (professoractividadenaolectiva)
        ''' and the non-teaching activities of his timetable, with their weekly times: Professor,
        ''' Cargo, Horario.
        ''' </summary>
        Public Function Imprime(p As Input) As Telerik.Reporting.Report
            ' UNION keeps each teacher and activity pair once, whether it comes from an assigned
            ' role, the timetable, or both. Only the assigned roles are filtered by year. Horario
            ' joins the pair's timetable lines by ISO weekday and start time, mapping day 1 to
            ' '2.ª' through 6 to 'Sáb.' and 7 to 'Dom.'. For example, Monday 10:00-10:50 plus
            ' Wednesday 14:00-14:50 gives "2.ª 10:00-10:50, 4.ª 14:00-14:50". A pair with no
            ' timetable lines gets an empty value. The inner joins drop pairs whose teacher or
            ' activity row is missing.
            Dim dt = Db.Q("SELECT coalesce(pr.nome, '') AS ""Professor"", coalesce(an.descricao, '') AS ""Cargo"", " &
                          "coalesce((SELECT string_agg(CASE extract(isodow from h.dia)::int WHEN 1 THEN '2.ª' WHEN 2 THEN '3.ª' WHEN 3 THEN '4.ª' WHEN 4 THEN '5.ª' WHEN 5 THEN '6.ª' WHEN 6 THEN 'Sáb.' ELSE 'Dom.' END " &
                          "|| ' ' || coalesce(h.horainicio, '') || '-' || coalesce(h.horatermo, ''), ', ' ORDER BY extract(isodow from h.dia), h.horainicio) FROM horario h " &
                          "WHERE h.fk_professor = x.fk_professor AND h.fk_actividadenaolectiva = x.fk_actividadenaolectiva), '') AS ""Horario"" " &
                          "FROM (SELECT fk_professor, fk_actividadenaolectiva FROM professoractividadenaolectiva WHERE anolectivo = @a AND fk_professor = ANY(@p) " &
                          "UNION SELECT fk_professor, fk_actividadenaolectiva FROM horario WHERE fk_actividadenaolectiva IS NOT NULL AND fk_professor = ANY(@p)) x " &
                          "JOIN professor pr ON pr.pk_professor = x.fk_professor JOIN actividadenaolectiva an ON an.pk_actividadenaolectiva = x.fk_actividadenaolectiva " &
                          "ORDER BY 1, 2", "a", p.AnoLetivo, "p", Db.Arr(p.FK_Professores))
            Dim rpt As New Telerik.Reporting.Report With {.Name = "EB196", .DocumentName = "Lista de atividades/cargos por docente", .DataSource = dt}
            ' Builds the text "N/N+1" by string concatenation, so a start year N shows as N
            ' followed by N+1.
            rpt.ReportParameters("AnoLetivo").Value = p.AnoLetivo & "/" & (p.AnoLetivo + 1)
            Return rpt
        End Function

    End Class

    ''' <summary>The activities and roles of the teachers of classes (EB197).</summary>
    Partial Public Class EB197

        Public Class Input
            Public Property AnoLetivo As Integer
            ''' <summary>The classes, by application (regular, professional).</summary>
            Public Property FK_Turmas As New Dictionary(Of AppItem, List(Of Integer))
            Public Property Formato As DownloadContentType = DownloadContentType.PDF
            Public Property UsaProfissional As Boolean
            Public Property AnoCurricular123 As Boolean
        End Class

        ''' <summary>
        ''' Per class given: its class director (professional classes: and course director, when
        ''' UsaProfissional) and the non-teaching activities of its timetable with their teachers:
        ''' Turma, Cargo, Professor.
        ''' </summary>
        Public Function Imprime(p As Input) As Telerik.Reporting.Report
            ' Any key but the professional one holds regular classes (the button's default key is its own application's).
            Dim regulares = If(p.FK_Turmas Is Nothing, New List(Of Integer), p.FK_Turmas.Where(Function(k) k.Key <> AppItem.Profissional).SelectMany(Function(k) k.Value).ToList())
            ' Professional classes are read only when UsaProfissional is set and the Profissional
            ' key is present. Otherwise an empty list is passed, so the two professional branches
            ' match nothing.
            Dim profissionais = If(p.UsaProfissional AndAlso p.FK_Turmas IsNot Nothing AndAlso p.FK_Turmas.ContainsKey(AppItem.Profissional), p.FK_Turmas(AppItem.Profissional), New List(Of Integer))
            ' Four UNION ALL branches. Directors carry o = 0 and timetable activities carry o = 1,
            ' so within each class the directors come first. A regular class is named by its
            ' year's short name, or its year's designacao, followed by the class designacao. A
            ' professional class gets "N.º " in front only with @a123. The director branches use
            ' inner joins, so a class without a director has no director row. Activity lines
            ' without a teacher keep an empty name, and DISTINCT collapses repeated lines.
            Dim dt = Db.Q("SELECT turma AS ""Turma"", cargo AS ""Cargo"", professor AS ""Professor"" FROM (" &
                          "SELECT trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS turma, 'Diretor(a) de Turma' AS cargo, coalesce(pr.nome, '') AS professor, 0 AS o " &
                          "FROM turma t LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano JOIN professor pr ON pr.pk_professor = t.fk_professordirectorturma WHERE t.pk_turma = ANY(@r) " &
                          "UNION ALL SELECT DISTINCT trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')), coalesce(an.descricao, ''), coalesce(pr.nome, ''), 1 " &
                          "FROM horario h JOIN turma t ON t.pk_turma = h.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano JOIN actividadenaolectiva an ON an.pk_actividadenaolectiva = h.fk_actividadenaolectiva " &
                          "LEFT JOIN professor pr ON pr.pk_professor = h.fk_professor WHERE h.fk_turma = ANY(@r) " &
                          "UNION ALL SELECT trim(CASE WHEN @a123 THEN coalesce(t.anocurricular::varchar || '.º ', '') ELSE '' END || coalesce(t.designacao, '')), 'Diretor(a) de Turma', coalesce(pr.nome, ''), 0 " &
                          "FROM profissional.turma t JOIN professor pr ON pr.pk_professor = t.fk_professordirectorturma WHERE t.pk_turma = ANY(@p) " &
                          "UNION ALL SELECT trim(CASE WHEN @a123 THEN coalesce(t.anocurricular::varchar || '.º ', '') ELSE '' END || coalesce(t.designacao, '')), 'Diretor(a) de Curso', coalesce(pr.nome, ''), 0 " &
                          "FROM profissional.turma t JOIN professor pr ON pr.pk_professor = t.fk_professordirectorcurso WHERE t.pk_turma = ANY(@p)) x ORDER BY turma, o, cargo, professor",
                          "r", Db.Arr(regulares), "p", Db.Arr(profissionais), "a123", p.AnoCurricular123)
            ' Fills the same report shape as EB196, with the class rows as DataSource and the
            ' school year shown as N/N+1.
            Dim rpt As New Telerik.Reporting.Report With {.Name = "EB197", .DocumentName = "Lista de atividades/cargos por turma", .DataSource = dt}
            rpt.ReportParameters("AnoLetivo").Value = p.AnoLetivo & "/" & (p.AnoLetivo + 1)
            Return rpt
        End Function

    End Class

End Namespace
