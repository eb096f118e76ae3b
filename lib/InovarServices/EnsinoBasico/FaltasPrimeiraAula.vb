Namespace InovarServices.EnsinoBasico

    ''' <summary>The class's first lesson of a day and the pupils absent from it (EB157).</summary>
    Partial Public Class FaltasTurmaTempo
        Public Property PK_Turma As Integer
        Public Property Dia As Date
        Public Property HoraInicio As String = ""
        Public Property HoraTermo As String = ""
        Public Property Disciplina As String = ""
        ''' <summary>The absent pupils: Numero, Nome, Disciplina, Tempos.</summary>
        Public Property Alunos As New List(Of DataRow)

        ''' <summary>The absent pupils as a table (Numero, Nome, Disciplina, Tempos), by class number.</summary>
        Public Function AlunosToDataTable() As DataTable
            Dim dt As New DataTable("Alunos")
            dt.Columns.Add("Numero", GetType(Integer))
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Tempos", GetType(Integer))
            For Each r In Alunos
                dt.Rows.Add(Db.I(r, "numero"), Db.Str(r, "nome"), Disciplina, Db.I(r, "tempos"))
            Next
            Return dt
        End Function
    End Class

    Partial Public Class FaltasService

        ''' <summary>
        ''' The class's first lesson of the day given (its timetable line of that weekday with the
        ''' earliest start) and the pupils of the class with an absence on that day in its subject.
        ''' With no lesson that day the list is empty.
        ''' </summary>
        Public Function DaListaDeAlunosTurmaComFaltaAPrimeiraAula(pkTurma As Integer, dia As Date) As FaltasTurmaTempo
            Dim r As New FaltasTurmaTempo With {.PK_Turma = pkTurma, .Dia = dia.Date}
            Dim ds = If(dia.DayOfWeek = DayOfWeek.Sunday, 7, CInt(dia.DayOfWeek))
            Dim h = Db.Q("SELECT coalesce(h.horainicio, '') AS horainicio, coalesce(h.horatermo, '') AS horatermo, coalesce(h.fk_disciplina, 0) AS fk_disciplina, coalesce(d.nomeextenso, '') AS disciplina " &
                         "FROM horario h LEFT JOIN disciplina d ON d.pk_disciplina = h.fk_disciplina WHERE h.fk_turma = @t AND extract(isodow from h.dia) = @s AND h.fk_disciplina IS NOT NULL ORDER BY h.horainicio LIMIT 1",
                         "t", pkTurma, "s", ds)
            If h.Rows.Count = 0 Then Return r
            r.HoraInicio = Db.Str(h.Rows(0), "horainicio")
            r.HoraTermo = Db.Str(h.Rows(0), "horatermo")
            r.Disciplina = Db.Str(h.Rows(0), "disciplina")
            r.Alunos = Db.Q("SELECT coalesce(m.numeroordemturma, 0) AS numero, coalesce(a.nome, '') AS nome, sum(coalesce(f.tempos, 1))::int AS tempos " &
                            "FROM faltaaluno f JOIN matricula m ON m.pk_matricula = f.fk_matricula JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                            "WHERE m.fk_turma = @t AND f.fk_disciplina = @d AND f.data = @dia GROUP BY m.numeroordemturma, a.nome ORDER BY 1, 2",
                            "t", pkTurma, "d", Db.I(h.Rows(0), "fk_disciplina"), "dia", dia.Date).Rows.Cast(Of DataRow)().ToList()
            Return r
        End Function

    End Class

End Namespace
