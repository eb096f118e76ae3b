Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>One lesson time of a class on a day: its timetable lesson and/or what the class agenda holds for it.</summary>
    Partial Public Class DTOAgendaProfessor
        Public Property Dia As Date
        Public Property HoraInicio As String = ""
        Public Property HoraTermo As String = ""
        ''' <summary>The name of the lesson time (tempolectivoturma / tempolectivo), else the hours.</summary>
        Public Property Tempo As String = ""
        ''' <summary>What is printed for the time: the agenda entry, else the subject of the timetable lesson.</summary>
        Public Property ActividadeHorario As String = ""
        ''' <summary>True when the class agenda has an entry for the time.</summary>
        Public Property Agenda As Boolean
        Public Property PK_Disciplina As Integer
        Public Property PK_Professor As Integer
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class ProfessorService

        Private Shared Function TabelaDias(dias As IEnumerable(Of Date)) As DataTable
            Dim dt As New DataTable
            dt.Columns.Add("Dia", GetType(Date))
            For Each dd In dias.Distinct().OrderBy(Function(x) x)
                dt.Rows.Add(dd)
            Next
            Return dt
        End Function

        ''' <summary>The days (column Dia) between two dates on which the class has lessons in its timetable.</summary>
        Public Function DalistaDiasMesHorarioProfessor(dataInicio As Date, dataTermo As Date, pkTurma As Integer) As DataTable
            Dim diasSemana = New HashSet(Of Integer)(Db.Ints("SELECT DISTINCT extract(isodow from dia)::int FROM horario WHERE fk_turma = @t AND dia IS NOT NULL", "t", pkTurma))
            Dim dias As New List(Of Date)
            Dim d = dataInicio.Date
            While d <= dataTermo.Date
                If diasSemana.Contains(If(d.DayOfWeek = DayOfWeek.Sunday, 7, CInt(d.DayOfWeek))) Then dias.Add(d)
                d = d.AddDays(1)
            End While
            Return TabelaDias(dias)
        End Function

        ''' <summary>The days (column Dia) between two dates on which the class agenda (agendaturma) has entries.</summary>
        Public Function DalistaDiasMesAgendaProfessor(dataInicio As Date, dataTermo As Date, pkTurma As Integer) As DataTable
            Return TabelaDias(Db.Q("SELECT DISTINCT data::date AS dia FROM agendaturma WHERE fk_turma = @t AND data::date BETWEEN @i AND @f", "t", pkTurma, "i", dataInicio.Date, "f", dataTermo.Date) _
                              .Rows.Cast(Of DataRow)().Select(Function(r) Db.D(r, "dia")))
        End Function

    End Class

    Partial Public Class ProfessorServiceNovoLayout

        ''' <summary>
        ''' The lesson times of a class on a day. With comHorario, every timetable lesson of the
        ''' weekday (when the day is within the school year, inicio1P to fim3P), each with the class
        ''' agenda entry for its hours when there is one; then the agenda entries at other hours.
        ''' Without it, only the agenda entries of the day.
        ''' </summary>
        Public Function DaDadosAgendaEHorarioProfessorDia(dia As Date, pkTurma As Integer, idAnoLectivo As Integer, inicio1P As Date, fim3P As Date, comHorario As Boolean) As List(Of DTOAgendaProfessor)
            Dim agenda = Db.Q("SELECT coalesce(horainicio, '') AS horainicio, coalesce(horatermo, '') AS horatermo, coalesce(descricao, '') AS descricao, " &
                              "coalesce(fk_disciplina, 0) AS fk_disciplina, coalesce(fk_professor, 0) AS fk_professor FROM agendaturma " &
                              "WHERE fk_turma = @t AND data::date = @d ORDER BY horainicio", "t", pkTurma, "d", dia.Date).Rows.Cast(Of DataRow)().ToList()
            Dim tempos = Db.Q("SELECT coalesce(horainicio, '') AS horainicio, coalesce(tempo, '') AS tempo FROM tempolectivoturma WHERE fk_turma = @t AND activo", "t", pkTurma) _
                .Rows.Cast(Of DataRow)().GroupBy(Function(r) Db.Str(r, "horainicio")).ToDictionary(Function(g) g.Key, Function(g) Db.Str(g.First(), "tempo"))
            Dim nomeTempo = Function(hi As String, ht As String) If(tempos.ContainsKey(hi) AndAlso tempos(hi) <> "", tempos(hi), hi & " - " & ht)
            Dim l As New List(Of DTOAgendaProfessor)
            Dim usadas As New HashSet(Of String)
            Dim dentroDoAno = (inicio1P = Date.MinValue OrElse dia.Date >= inicio1P.Date) AndAlso (fim3P = Date.MinValue OrElse dia.Date <= fim3P.Date)
            If comHorario AndAlso dentroDoAno Then
                Dim ds = If(dia.DayOfWeek = DayOfWeek.Sunday, 7, CInt(dia.DayOfWeek))
                For Each h As DataRow In Db.Q("SELECT coalesce(h.horainicio, '') AS horainicio, coalesce(h.horatermo, '') AS horatermo, coalesce(h.fk_disciplina, 0) AS fk_disciplina, " &
                                              "coalesce(h.fk_professor, 0) AS fk_professor, coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, '') AS disciplina " &
                                              "FROM horario h LEFT JOIN disciplina d ON d.pk_disciplina = h.fk_disciplina WHERE h.fk_turma = @t AND extract(isodow from h.dia) = @s ORDER BY h.horainicio",
                                              "t", pkTurma, "s", ds).Rows
                    Dim hi = Db.Str(h, "horainicio"), ht = Db.Str(h, "horatermo")
                    Dim entradas = agenda.Where(Function(a) Db.Str(a, "horainicio") = hi).ToList()
                    usadas.Add(hi)
                    l.Add(New DTOAgendaProfessor With {
                        .Dia = dia.Date, .HoraInicio = hi, .HoraTermo = ht, .Tempo = nomeTempo(hi, ht),
                        .Agenda = entradas.Count > 0,
                        .ActividadeHorario = If(entradas.Count > 0, String.Join(" / ", entradas.Select(Function(a) Db.Str(a, "descricao"))), Db.Str(h, "disciplina")),
                        .PK_Disciplina = Db.I(h, "fk_disciplina"), .PK_Professor = Db.I(h, "fk_professor")})
                Next
            End If
            For Each a In agenda.Where(Function(x) Not usadas.Contains(Db.Str(x, "horainicio")))
                l.Add(New DTOAgendaProfessor With {
                    .Dia = dia.Date, .HoraInicio = Db.Str(a, "horainicio"), .HoraTermo = Db.Str(a, "horatermo"), .Tempo = nomeTempo(Db.Str(a, "horainicio"), Db.Str(a, "horatermo")),
                    .Agenda = True, .ActividadeHorario = Db.Str(a, "descricao"), .PK_Disciplina = Db.I(a, "fk_disciplina"), .PK_Professor = Db.I(a, "fk_professor")})
            Next
            Return l.OrderBy(Function(x) x.HoraInicio).ToList()
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class EscolaService

        ''' <summary>The name of a school of the group (escolaagrupamento), else of the school (escola); "" when none.</summary>
        Public Function GetNomeEscolaPeloPK(idEscola As Integer) As String
            Dim o = Db.S("SELECT nome FROM escolaagrupamento WHERE pk_escolaagrupamento = @e", "e", idEscola)
            If o Is Nothing Then o = Db.S("SELECT coalesce(nullif(nomeimpressao, ''), nomeescola) FROM escola WHERE pk_escola = @e", "e", idEscola)
            Return If(o Is Nothing, "", CStr(o))
        End Function

        ''' <summary>The active schools of the group (table escolaagrupamento), by name.</summary>
        Public Function DaEscolasAtivasAgrpCombo() As List(Of Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo)
            Return Db.Q("SELECT pk_escolaagrupamento, coalesce(nome, '') AS nome, coalesce(codigo, '') AS codigo, activa FROM escolaagrupamento WHERE activa ORDER BY nome") _
                .Rows.Cast(Of DataRow)().Select(Function(r) New Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo With {
                    .Pk_EscolaAgrupamento = Db.I(r, "pk_escolaagrupamento"),
                    .Nome = Db.Str(r, "nome"),
                    .Codigo = Db.Str(r, "codigo"),
                    .Activa = Db.B(r, "activa")}).ToList()
        End Function

    End Class

End Namespace
