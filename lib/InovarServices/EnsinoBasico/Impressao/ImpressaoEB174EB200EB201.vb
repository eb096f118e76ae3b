Imports InovarMais.Core.Shared
Imports MembershipRolesProfiles.RGPD

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>Pupils whose vaccines are overdue (EB200): the next dose (vacinaaluno.dataproxima) before the date given.</summary>
    Partial Public Class EB200

        Partial Public Class Input
            Public Property AnoLetivo As Integer
            Public Property AnoLetivoTexto As String = ""
            Public Property Data As Date
            Public Property Id As String = ""
            Public Property ContentType As DownloadContentType = DownloadContentType.PDF
        End Class

        ''' <summary>
        ''' The pupils enrolled in the school year with a vaccine whose next dose was due before the
        ''' date: Turma, Numero, Aluno, Vacina, DataVacina, DataProxima; the consultation of their
        ''' data is logged (RGPD) for the user, from the ip, application and view given.
        ''' </summary>
        Public Function Print(p As Input, ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade) As Telerik.Reporting.Report
            Dim dt = Db.Q("SELECT DISTINCT trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", " &
                          "coalesce(m.numeroordemturma, 0) AS ""Numero"", a.pk_identaluno AS ""IdAluno"", coalesce(a.nome, '') AS ""Aluno"", coalesce(v.vacina, '') AS ""Vacina"", " &
                          "to_char(v.data, 'DD-MM-YYYY') AS ""DataVacina"", to_char(v.dataproxima, 'DD-MM-YYYY') AS ""DataProxima"", v.dataproxima " &
                          "FROM vacinaaluno v JOIN identaluno a ON a.pk_identaluno = v.fk_aluno JOIN matricula m ON m.fk_aluno = a.pk_identaluno JOIN turma t ON t.pk_turma = m.fk_turma " &
                          "LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano WHERE t.anolectivo = @l AND v.dataproxima IS NOT NULL AND v.dataproxima::date < @d " &
                          "AND NOT EXISTS (SELECT 1 FROM vacinaaluno v2 WHERE v2.fk_aluno = v.fk_aluno AND v2.vacina = v.vacina AND v2.data > v.data) " &
                          "ORDER BY 1, 2, 4, v.dataproxima", "l", p.AnoLetivo, "d", p.Data.Date)
            Return Vacinas.Relatorio(dt, p.Id, "Alunos com vacinas que prescreveram", p.AnoLetivoTexto, ip, modulo, vista, entUtilizador)
        End Function

    End Class

    ''' <summary>Pupils with vaccination records of a vaccine (EB201).</summary>
    Partial Public Class EB201

        Partial Public Class Input
            Public Property AnoLetivo As Integer
            Public Property AnoLetivoTexto As String = ""
            Public Property IdVacina As Integer?
            Public Property Id As String = ""
            Public Property ContentType As DownloadContentType = DownloadContentType.PDF
        End Class

        ''' <summary>
        ''' The pupils enrolled in the school year with records of the vaccine given (table vacina;
        ''' all vaccines when none): Turma, Numero, Aluno, Vacina, DataVacina, DataProxima; the
        ''' consultation is logged (RGPD).
        ''' </summary>
        Public Function Print(p As Input, ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade) As Telerik.Reporting.Report
            Dim idVacina = If(p.IdVacina.HasValue, p.IdVacina.Value, 0)
            Dim dt = Db.Q("SELECT DISTINCT trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", " &
                          "coalesce(m.numeroordemturma, 0) AS ""Numero"", a.pk_identaluno AS ""IdAluno"", coalesce(a.nome, '') AS ""Aluno"", coalesce(v.vacina, '') AS ""Vacina"", " &
                          "to_char(v.data, 'DD-MM-YYYY') AS ""DataVacina"", to_char(v.dataproxima, 'DD-MM-YYYY') AS ""DataProxima"", v.data " &
                          "FROM vacinaaluno v JOIN identaluno a ON a.pk_identaluno = v.fk_aluno JOIN matricula m ON m.fk_aluno = a.pk_identaluno JOIN turma t ON t.pk_turma = m.fk_turma " &
                          "LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano WHERE t.anolectivo = @l " &
                          "AND (@v = 0 OR v.fk_vacina = @v OR v.vacina = (SELECT designacao FROM vacina WHERE pk_vacina = @v)) ORDER BY 1, 2, 4, v.data", "l", p.AnoLetivo, "v", idVacina)
            Return Vacinas.Relatorio(dt, p.Id, "Alunos com registos de vacinação", p.AnoLetivoTexto, ip, modulo, vista, entUtilizador)
        End Function

    End Class

    Friend NotInheritable Class Vacinas
        Private Sub New()
        End Sub

        ''' <summary>The report of the vaccination rows (without the keys), and the RGPD log of the pupils shown.</summary>
        Friend Shared Function Relatorio(dt As DataTable, id As String, titulo As String, anoLetivo As String, ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade) As Telerik.Reporting.Report
            Dim alunos = dt.Rows.Cast(Of DataRow)().Select(Function(r) Db.I(r, "IdAluno")).Distinct().ToList()
            For Each c In {"IdAluno", "dataproxima", "data"}
                If dt.Columns.Contains(c) Then dt.Columns.Remove(c)
            Next
            Dim rpt As New Telerik.Reporting.Report With {.Name = If(String.IsNullOrEmpty(id), "EB200", id), .DocumentName = titulo, .DataSource = dt}
            rpt.ReportParameters("AnoLetivo").Value = anoLetivo
            If alunos.Count > 0 Then
                RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(ip, modulo, vista, entUtilizador, RGPD_Helper.GetEntidadeFromAlunos(alunos),
                                                             New List(Of String) From {"Vacinas"}))
            End If
            Return rpt
        End Function
    End Class

    ''' <summary>The teachers' absences between two dates (EB174).</summary>
    Partial Public Class EB174

        Partial Public Class Input
            Public Property Begin As Date
            Public Property Finish As Date
            Public Property ContentType As DownloadContentType = DownloadContentType.PDF
            Public Property Id As String = ""
        End Class

        ''' <summary>
        ''' The absences of the teachers (faltaprofessor) between the dates: Data, Professor, Hora
        ''' (the lesson's start and end when porHoraInicioFim, else its start), Turma, Disciplina,
        ''' Justificada, of the lessons of the regular timetables (anoCurricular123, the naming of the
        ''' professional classes, does not apply to them). idEscola: the school whose classes are listed (0: all).
        ''' </summary>
        Public Function Listar(p As Input, anoCurricular123 As Boolean, idEscola As Integer, porHoraInicioFim As Boolean) As Telerik.Reporting.Report
            Dim dt = Db.Q("SELECT to_char(f.data, 'DD-MM-YYYY') AS ""Data"", coalesce(pr.nome, '') AS ""Professor"", " &
                          "CASE WHEN @h AND coalesce(h.horatermo, '') <> '' THEN coalesce(h.horainicio, f.horainicio, '') || ' - ' || h.horatermo ELSE coalesce(h.horainicio, f.horainicio, 'Dia inteiro') END AS ""Hora"", " &
                          "trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", coalesce(d.nomeextenso, an.descricao, '') AS ""Disciplina"", " &
                          "CASE WHEN coalesce(f.justificada, false) THEN 'Sim' ELSE 'Não' END AS ""Justificada"" " &
                          "FROM faltaprofessor f LEFT JOIN horario h ON h.pk_horario = f.fk_horario LEFT JOIN professor pr ON pr.pk_professor = coalesce(f.fk_professor, h.fk_professor) " &
                          "LEFT JOIN turma t ON t.pk_turma = h.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano LEFT JOIN disciplina d ON d.pk_disciplina = h.fk_disciplina " &
                          "LEFT JOIN actividadenaolectiva an ON an.pk_actividadenaolectiva = h.fk_actividadenaolectiva " &
                          "WHERE f.data::date BETWEEN @i AND @f AND (@e = 0 OR t.fk_escola = @e OR t.pk_turma IS NULL) ORDER BY f.data, pr.nome, 3",
                          "i", p.Begin.Date, "f", p.Finish.Date, "h", porHoraInicioFim, "e", idEscola)
            Dim rpt As New Telerik.Reporting.Report With {.Name = If(String.IsNullOrEmpty(p.Id), "EB174", p.Id), .DocumentName = "Relação de faltas de docente", .DataSource = dt}
            rpt.ReportParameters("DataInicio").Value = p.Begin.ToString("dd-MM-yyyy")
            rpt.ReportParameters("DataTermo").Value = p.Finish.ToString("dd-MM-yyyy")
            Return rpt
        End Function

    End Class

End Namespace
