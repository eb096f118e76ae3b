Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The timetable of a class of the regular teaching (EB067) as the timetable layouts take it.</summary>
    Partial Public Class EB067_Report

        ''' <summary>The layout kind and the timetable of a class.</summary>
        Partial Public Class Dados
            ''' <summary>
            ''' Chosen by GetDadosReport: with comSabado always TipoCom2DiasFimDeSemana; otherwise
            ''' C1 for pre-school and first-cycle classes and TipoNormal for the rest. GetReport
            ''' hands it to SetToReport.
            ''' </summary>
            Public Property TipoRelatorio As Global.Relatorios.Common.SubHorario.Tipo
            Public Property DadosReport As Global.Relatorios.Alunos.EB067_HLT_PR.Formula
        End Class

        ''' <summary>
        ''' The timetable of a class: one line per lesson time (compacto: only the times with
        ''' lessons; else every lesson time of the class too), each weekday with "subject (teacher)
        ''' room"; the subjects with their teachers; the class's year, director and financing. With
        ''' comSabado Saturday is printed too. Nothing when the class does not exist.
        ''' </summary>
        Public Shared Function GetDadosReport(pkTurma As Integer, modalidade As ModalidadeDeEnsino, comSabado As Boolean, dataHorario As Date, anoLetivoTexto As String,
                                              nomeReduzidoDocente As Boolean, compacto As Boolean) As Dados
            ' The LEFT JOINs and coalesce make a class with no year, level or director still give
            ' one row, with '' or 0 in place of nulls. The level is the class's own, else its
            ' year's level.
            Dim t = Db.Q("SELECT coalesce(t.designacao, '') AS designacao, coalesce(nullif(n.nomeextensoparaturma, ''), n.designacao, '') AS ano, coalesce(ne.designacao, '') AS ensino, " &
                         "coalesce(t.financiadapoph, false) AS financiada, coalesce(p.nome, '') AS diretor, coalesce(t.fk_nivelensino, n.fk_nivelensino, 0) AS nivel " &
                         "FROM turma t LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano LEFT JOIN nivelensino ne ON ne.pk_nivelensino = coalesce(t.fk_nivelensino, n.fk_nivelensino) " &
                         "LEFT JOIN professor p ON p.pk_professor = t.fk_professordirectorturma WHERE t.pk_turma = @t", "t", pkTurma)
            ' An unknown class yields Nothing, and GetReport then returns the layout without
            ' calling SetToReport.
            If t.Rows.Count = 0 Then Return Nothing
            Dim tr = t.Rows(0)
            ' dia is the ISO weekday (Monday 1 to Sunday 7), so texto(1) to texto(6) below are
            ' Monday to Saturday and Sunday lessons are never printed. The subject falls back from
            ' short name to long name to non-teaching activity. @r picks the teacher's short name.
            ' Ordering by start, weekday and shift puts the lessons of one cell in shift order.
            Dim aulas = Db.Q("SELECT coalesce(extract(isodow from h.dia)::int, 0) AS dia, coalesce(h.horainicio, '') AS horainicio, coalesce(h.horatermo, '') AS horatermo, " &
                             "coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, an.descricao, '') AS disciplina, " &
                             "CASE WHEN @r THEN coalesce(nullif(p.nomereduzido, ''), p.nome, '') ELSE coalesce(p.nome, '') END AS professor, coalesce(s.abreviatura, '') AS sala, " &
                             "coalesce(h.numeroturno, 0) AS turno FROM horario h LEFT JOIN disciplina d ON d.pk_disciplina = h.fk_disciplina " &
                             "LEFT JOIN actividadenaolectiva an ON an.pk_actividadenaolectiva = h.fk_actividadenaolectiva LEFT JOIN professor p ON p.pk_professor = h.fk_professor " &
                             "LEFT JOIN sala s ON s.pk_sala = h.fk_sala WHERE h.fk_turma = @t ORDER BY h.horainicio, 1, h.numeroturno", "t", pkTurma, "r", nomeReduzidoDocente).Rows.Cast(Of DataRow)().ToList()
            ' The row key is the text "start - end", for example "08:30 - 09:20". It is built the
            ' same way as the tempolectivoturma text below, so Distinct merges a lesson time with
            ' the matching class lesson time.
            Dim horas = aulas.Select(Function(a) Db.Str(a, "horainicio") & " - " & Db.Str(a, "horatermo")).ToList()
            ' The full layout also adds every active lesson time of the class, so times without
            ' lessons print as blank rows.
            If Not compacto Then
                horas.AddRange(Db.Q("SELECT coalesce(horainicio, '') || ' - ' || coalesce(horatermo, '') AS h FROM tempolectivoturma WHERE fk_turma = @t AND activo", "t", pkTurma) _
                               .Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "h")))
            End If
            Dim horario As New List(Of Global.Relatorios.Common.SubHorario.DiaHorario)
            ' Times are ordered as text, character by character: "08:30 - 09:20" comes before
            ' "10:00 - 10:50".
            For Each h In horas.Distinct().OrderBy(Function(x) x)
                ' A local copy of the time, which the texto lambda captures and compares with each
                ' lesson's time text.
                Dim hh = h
                Dim linha As New Global.Relatorios.Common.SubHorario.DiaHorario With {.Horas = hh}
                ' Joins with " / " every lesson on that weekday and time, each as "subject (Tn)
                ' (teacher) room". The shift is added only when turno > 0 and the teacher only
                ' when known. Trim drops the trailing space when the room is empty. Two shifts
                ' give "MAT (T1) (Teacher A) S1 / MAT (T2) (Teacher B) S2".
                Dim texto = Function(dia As Integer) String.Join(" / ", aulas.Where(Function(a) Db.I(a, "dia") = dia AndAlso Db.Str(a, "horainicio") & " - " & Db.Str(a, "horatermo") = hh) _
                                                                          .Select(Function(a) (Db.Str(a, "disciplina") & If(Db.I(a, "turno") > 0, " (T" & Db.I(a, "turno") & ")", "") &
                                                                                              If(Db.Str(a, "professor") = "", "", " (" & Db.Str(a, "professor") & ")") & " " & Db.Str(a, "sala")).Trim()))
                linha.Disciplina_2feira = texto(1)
                linha.Disciplina_3feira = texto(2)
                linha.Disciplina_4feira = texto(3)
                linha.Disciplina_5feira = texto(4)
                linha.Disciplina_6feira = texto(5)
                ' Without comSabado the Saturday cell is always empty, even if Saturday lessons
                ' exist.
                linha.Disciplina_Sabado = If(comSabado, texto(6), "")
                horario.Add(linha)
            Next
            ' Subjects come from the class's curricular offer, so a subject with no linked teacher
            ' still appears with ''. string_agg DISTINCT lists each teacher once, and rows follow
            ' the matrix order.
            Dim docentes = Db.Q("SELECT coalesce(d.nomeextenso, '') AS disciplina, coalesce(string_agg(DISTINCT p.nome, ', '), '') AS professores " &
                                "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                "LEFT JOIN ligacaoprofessorturma l ON l.fk_turma = oc.fk_turma AND l.fk_disciplina = d.pk_disciplina LEFT JOIN professor p ON p.pk_professor = l.fk_professor " &
                                "WHERE oc.fk_turma = @t GROUP BY d.nomeextenso, mc.ordem ORDER BY mc.ordem, d.nomeextenso", "t", pkTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New Global.Relatorios.Common.SubProfessoresDisciplinas.DisciplinaProfessor With {
                    .Disciplina = Db.Str(r, "disciplina"), .Professor = Db.Str(r, "professores")}).ToList()
            ' Pre-school counts together with the first cycle for the C1 layout.
            Dim primeiroCiclo = Db.I(tr, "nivel") = CInt(NivelEnsino.PreEscolar) OrElse Db.I(tr, "nivel") = CInt(NivelEnsino.Primeiro_CEB)
            Return New Dados With {
                .TipoRelatorio = If(comSabado, Global.Relatorios.Common.SubHorario.Tipo.TipoCom2DiasFimDeSemana, If(primeiroCiclo, Global.Relatorios.Common.SubHorario.Tipo.C1, Global.Relatorios.Common.SubHorario.Tipo.TipoNormal)),
                .DadosReport = New Global.Relatorios.Alunos.EB067_HLT_PR.Formula With {
                    .AnoEscolar = Db.Str(tr, "ano"),
                    .AnoLetivo = anoLetivoTexto,
                    .ComFinanciamento = Db.B(tr, "financiada"),
                    .DiretorTurma = Db.Str(tr, "diretor"),
                    .Ensino = If(Db.Str(tr, "ensino") = "", "Ensino Básico", Db.Str(tr, "ensino")),
                    .Turma = Db.Str(tr, "designacao"),
                    .Horario = horario,
                    .ProfessoresDisciplinas = docentes}}
        End Function

        ''' <summary>The timetable report of a class (layout EB067_HLT); an empty one when the class does not exist.</summary>
        Public Shared Function GetReport(pkTurma As Integer, modalidade As ModalidadeDeEnsino, comSabado As Boolean, dataHorario As Date, anoLetivoTexto As String,
                                         nomeReduzidoDocente As Boolean, nomeReduzidoRelatorio As String, compacto As Boolean) As Telerik.Reporting.IReportDocument
            ' The layout is built before the data, so an unknown class still returns a report,
            ' just an unfilled one.
            Dim r As New Global.Relatorios.Alunos.EB067_HLT(nomeReduzidoRelatorio)
            Dim d = GetDadosReport(pkTurma, modalidade, comSabado, dataHorario, anoLetivoTexto, nomeReduzidoDocente, compacto)
            ' The timetable date is passed as text in the dd-MM-yyyy format.
            If d IsNot Nothing Then r.SetToReport(d.TipoRelatorio, d.DadosReport, anoLetivoTexto, dataHorario.ToString("dd-MM-yyyy"), comSabado, compacto)
            Return r
        End Function

    End Class

End Namespace
