Namespace InovarServices

    ''' <summary>
    ''' The lessons and non-teaching activities of the teachers' timetables (table horario) that,
    ''' between two dates, have no written summary (sumarioturma / sumarioactividadenaolectiva) or whose
    ''' teacher was absent (faltaprofessor), as in the other part of this class. A timetable row of weekday dia (1 = Monday ... 7 =
    ''' Sunday) stands for one lesson on each date of that weekday.
    ''' </summary>
    Partial Public Class FaltaSumarios

        ''' <summary>One lesson of the timetable on one date (the lesson's keys; its texts and flags are in the other part of this class).</summary>
        Partial Public Class DTOFaltasSumarios
            Public Property PK_Horario As Integer
            Public Property PK_Turma As Integer
            Public Property PK_Disciplina As Integer
            Public Property PK_ProfessorOriginal As Integer
            Public Property Turno As Integer
            Public Property DisciplinaTemMaisD1Turno As Boolean
        End Class

        ''' <summary>One non-teaching activity of the timetable on one date whose summary was not written.</summary>
        Partial Public Class DTOSumarioAtividNletivasNelaborados
            Public Property PK_Horario As Integer
            Public Property PK_Professor As Integer
            ''' <summary>The non-teaching activity (role) of the timetable row.</summary>
            Public Property pkCargo As Integer
            Public Property Professor As String = ""
            Public Property Cargo As String = ""
            ''' <summary>The date, as dd-MM-yyyy.</summary>
            Public Property DataSumario As String = ""
            Public Property Tempo As String = ""
            Public Property Ano As String = ""
            Public Property Turma As String = ""
            Public Property professorFaltou As Boolean
        End Class

        Private Const SqlHorario As String =
            "SELECT h.pk_horario, coalesce(extract(isodow from h.dia)::int, 0) AS dia, coalesce(h.horainicio, '') AS horainicio, coalesce(h.horatermo, '') AS horatermo, " &
            "coalesce(h.fk_turma, 0) AS fk_turma, coalesce(h.fk_actividadenaolectiva, 0) AS fk_actividadenaolectiva, coalesce(h.fk_disciplina, 0) AS fk_disciplina, coalesce(h.fk_professor, 0) AS fk_professor, coalesce(h.numeroturno, 0) AS numeroturno, " &
            "coalesce(p.nome, '') AS professor, coalesce(t.designacao, '') AS turma, coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') AS ano, " &
            "coalesce(d.nomeextenso, '') AS disciplina, coalesce(an.descricao, '') AS cargo, " &
            "coalesce((SELECT tt.tempo FROM tempolectivoturma tt WHERE tt.fk_turma = h.fk_turma AND tt.horainicio = h.horainicio AND tt.activo LIMIT 1), " &
            "(SELECT tl.tempo FROM tempolectivo tl WHERE tl.fk_escola = t.fk_escola AND tl.horainicio = h.horainicio LIMIT 1), '') AS tempo, " &
            "(SELECT count(DISTINCT h2.numeroturno) FROM horario h2 WHERE h2.fk_turma = h.fk_turma AND h2.fk_disciplina = h.fk_disciplina) AS turnos " &
            "FROM horario h LEFT JOIN professor p ON p.pk_professor = h.fk_professor LEFT JOIN turma t ON t.pk_turma = h.fk_turma " &
            "LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano LEFT JOIN disciplina d ON d.pk_disciplina = h.fk_disciplina " &
            "LEFT JOIN actividadenaolectiva an ON an.pk_actividadenaolectiva = h.fk_actividadenaolectiva "

        ''' <summary>The dates from dataInicio to dataTermo (never before inicioAno) with their weekday 1 = Monday ... 7 = Sunday.</summary>
        Private Shared Function Datas(dataInicio As Date, dataTermo As Date, inicioAno As Date) As List(Of Date)
            Dim l As New List(Of Date)
            Dim d = If(dataInicio.Date < inicioAno.Date, inicioAno.Date, dataInicio.Date)
            While d <= dataTermo.Date
                l.Add(d)
                d = d.AddDays(1)
            End While
            Return l
        End Function

        Private Shared Function DiaSemana(d As Date) As Integer
            Return If(d.DayOfWeek = DayOfWeek.Sunday, 7, CInt(d.DayOfWeek))
        End Function

        Private Shared Function TextoTempo(r As DataRow, horaInicioHoraTermo As Boolean) As String
            Dim horas = Db.Str(r, "horainicio") & " - " & Db.Str(r, "horatermo")
            If horaInicioHoraTermo OrElse Db.Str(r, "tempo") = "" Then Return horas
            Return Db.Str(r, "tempo")
        End Function

        ''' <summary>The summaries written between two dates (sumarioturma): "turma|disciplina|yyyyMMdd|horainicio" (horainicio empty: the whole day).</summary>
        Private Shared Function Sumarios(dataInicio As Date, dataTermo As Date) As HashSet(Of String)
            Return New HashSet(Of String)(Db.Q("SELECT fk_turma, fk_disciplina, data, coalesce(horainicio, '') AS horainicio FROM sumarioturma WHERE data BETWEEN @i AND @f",
                                               "i", dataInicio.Date, "f", dataTermo.Date).Rows.Cast(Of DataRow)() _
                                               .Select(Function(r) Db.I(r, "fk_turma") & "|" & Db.I(r, "fk_disciplina") & "|" & Db.D(r, "data").ToString("yyyyMMdd") & "|" & Db.Str(r, "horainicio")))
        End Function

        ''' <summary>The teachers' absences between two dates (faltaprofessor): "professor|yyyyMMdd|horainicio" (horainicio empty: the whole day).</summary>
        Private Shared Function Faltas(dataInicio As Date, dataTermo As Date) As HashSet(Of String)
            Return New HashSet(Of String)(Db.Q("SELECT fk_professor, data, coalesce(horainicio, '') AS horainicio FROM faltaprofessor WHERE data BETWEEN @i AND @f",
                                               "i", dataInicio.Date, "f", dataTermo.Date).Rows.Cast(Of DataRow)() _
                                               .Select(Function(r) Db.I(r, "fk_professor") & "|" & Db.D(r, "data").ToString("yyyyMMdd") & "|" & Db.Str(r, "horainicio")))
        End Function

        Private Shared Function Faltou(faltas As HashSet(Of String), pkProfessor As Integer, dia As Date, horaInicio As String) As Boolean
            Dim k = pkProfessor & "|" & dia.ToString("yyyyMMdd") & "|"
            Return faltas.Contains(k) OrElse faltas.Contains(k & horaInicio)
        End Function

        Private Shared Function ListaHorario(horario As DataTable, dataInicio As Date, dataTermo As Date, inicioAno As Date, horaInicioHoraTermo As Boolean) As List(Of DTOFaltasSumarios)
            Dim feitos = Sumarios(dataInicio, dataTermo)
            Dim ausencias = Faltas(dataInicio, dataTermo)
            Dim l As New List(Of DTOFaltasSumarios)
            For Each dd In Datas(dataInicio, dataTermo, inicioAno)
                Dim dia = DiaSemana(dd)
                For Each r As DataRow In horario.Rows
                    If Db.I(r, "dia") <> dia Then Continue For
                    Dim chave = Db.I(r, "fk_turma") & "|" & Db.I(r, "fk_disciplina") & "|" & dd.ToString("yyyyMMdd") & "|"
                    l.Add(New DTOFaltasSumarios With {
                        .PK_Horario = Db.I(r, "pk_horario"),
                        .PK_Turma = Db.I(r, "fk_turma"),
                        .PK_Disciplina = Db.I(r, "fk_disciplina"),
                        .PK_ProfessorOriginal = Db.I(r, "fk_professor"),
                        .IdDisciplina = Db.I(r, "fk_disciplina"),
                        .IdProfessor = Db.I(r, "fk_professor"),
                        .ComHoras = horaInicioHoraTermo,
                        .ProfessorOriginal = Db.Str(r, "professor"),
                        .DataSumario = dd,
                        .HoraInicio = Db.Str(r, "horainicio"),
                        .HoraTermo = Db.Str(r, "horatermo"),
                        .Tempo = TextoTempo(r, horaInicioHoraTermo),
                        .Ano = Db.Str(r, "ano"),
                        .Turma = Db.Str(r, "turma"),
                        .Disciplina = Db.Str(r, "disciplina"),
                        .Turno = Db.I(r, "numeroturno"),
                        .DisciplinaTemMaisD1Turno = CLng(r("turnos")) > 1,
                        .SumarioFeito = feitos.Contains(chave) OrElse feitos.Contains(chave & Db.Str(r, "horainicio")),
                        .ProfessorNaoFaltou = Not Faltou(ausencias, Db.I(r, "fk_professor"), dd, Db.Str(r, "horainicio"))})
                Next
            Next
            Return l
        End Function

        ''' <summary>
        ''' Every lesson of the timetables between two dates (from the start of the school year on),
        ''' with whether its summary was written and whether its teacher was present; soComFalha keeps
        ''' only those missing a summary or with the teacher absent. The lessons come in class order
        ''' (numPautaTurmaProcesso does not change the lessons).
        ''' </summary>
        Public Function FaltasProfessoresSumariosEntreDatas(dataInicio As Date, dataTermo As Date, inicioAno As Date, soComFalha As Boolean, numPautaTurmaProcesso As Boolean, horaInicioHoraTermo As Boolean) As List(Of DTOFaltasSumarios)
            Dim h = Db.Q(SqlHorario & "WHERE h.fk_disciplina IS NOT NULL AND h.fk_turma IS NOT NULL ORDER BY p.nome, h.horainicio")
            Dim l = ListaHorario(h, dataInicio, dataTermo, inicioAno, horaInicioHoraTermo)
            If soComFalha Then l = l.Where(Function(x) Not x.SumarioFeito OrElse Not x.ProfessorNaoFaltou).ToList()
            Return l
        End Function

        ''' <summary>
        ''' The lessons of the classes of a school (of one class when pkTurma is not 0) between two
        ''' dates whose summary was not written or whose teacher was absent (soSemSumario: only the
        ''' ones with no summary).
        ''' </summary>
        Public Function SumariosNaoElaboradosEntreDatasPorEscola(dataInicio As Date, dataTermo As Date, inicioAno As Date, pkEscola As Integer, soSemSumario As Boolean, numPautaTurmaProcesso As Boolean, horaInicioHoraTermo As Boolean, Optional pkTurma As Integer = 0) As List(Of DTOFaltasSumarios)
            Dim h = Db.Q(SqlHorario & "WHERE h.fk_disciplina IS NOT NULL AND t.fk_escola = @e AND (@t = 0 OR h.fk_turma = @t) ORDER BY p.nome, h.horainicio", "e", pkEscola, "t", pkTurma)
            Return ListaHorario(h, dataInicio, dataTermo, inicioAno, horaInicioHoraTermo).Where(Function(x) Not x.SumarioFeito OrElse (Not soSemSumario AndAlso Not x.ProfessorNaoFaltou)).ToList()
        End Function

        Private Shared Function AtividadesNaoLetivas(dataInicio As Date, dataTermo As Date, pkProfessor As Integer, horaInicioHoraTermo As Boolean) As List(Of DTOSumarioAtividNletivasNelaborados)
            Dim h = Db.Q(SqlHorario & "WHERE h.fk_actividadenaolectiva IS NOT NULL AND (@p = 0 OR h.fk_professor = @p) ORDER BY p.nome, h.horainicio", "p", pkProfessor)
            Dim feitos = New HashSet(Of String)(Db.Q("SELECT fk_professor, fk_actividadenaolectiva, data::date AS data, coalesce(horainicio, '') AS horainicio FROM sumarioactividadenaolectiva " &
                                                     "WHERE data::date BETWEEN @i AND @f", "i", dataInicio.Date, "f", dataTermo.Date).Rows.Cast(Of DataRow)() _
                                                     .Select(Function(r) Db.I(r, "fk_professor") & "|" & Db.I(r, "fk_actividadenaolectiva") & "|" & Db.D(r, "data").ToString("yyyyMMdd") & "|" & Db.Str(r, "horainicio")))
            Dim ausencias = Faltas(dataInicio, dataTermo)
            Dim l As New List(Of DTOSumarioAtividNletivasNelaborados)
            For Each dd In Datas(dataInicio, dataTermo, Date.MinValue)
                Dim dia = DiaSemana(dd)
                For Each r As DataRow In h.Rows
                    If Db.I(r, "dia") <> dia Then Continue For
                    Dim pkH = Db.I(r, "pk_horario")
                    Dim chave = Db.I(r, "fk_professor") & "|" & Db.I(r, "fk_actividadenaolectiva") & "|" & dd.ToString("yyyyMMdd") & "|" & Db.Str(r, "horainicio")
                    If feitos.Contains(chave) Then Continue For
                    l.Add(New DTOSumarioAtividNletivasNelaborados With {
                        .PK_Horario = pkH,
                        .PK_Professor = Db.I(r, "fk_professor"),
                        .pkCargo = Db.I(r, "fk_actividadenaolectiva"),
                        .Professor = Db.Str(r, "professor"),
                        .Cargo = Db.Str(r, "cargo"),
                        .DataSumario = dd.ToString("dd-MM-yyyy"),
                        .Tempo = TextoTempo(r, horaInicioHoraTermo),
                        .Ano = Db.Str(r, "ano"),
                        .Turma = Db.Str(r, "turma"),
                        .professorFaltou = Faltou(ausencias, Db.I(r, "fk_professor"), dd, Db.Str(r, "horainicio"))})
                Next
            Next
            Return l
        End Function

        ''' <summary>The non-teaching activities of all teachers between two dates whose summary was not written.</summary>
        Public Function SumariosNaoElaboradosAtividadesNaoLetivas(dataInicio As Date, dataTermo As Date, horaInicioHoraTermo As Boolean) As List(Of DTOSumarioAtividNletivasNelaborados)
            Return AtividadesNaoLetivas(dataInicio, dataTermo, 0, horaInicioHoraTermo)
        End Function

        ''' <summary>The non-teaching activities of one teacher between two dates whose summary was not written.</summary>
        Public Function SumariosNaoElaboradosAtividadesNaoLetivas(dataInicio As Date, dataTermo As Date, pkProfessor As Integer, horaInicioHoraTermo As Boolean) As List(Of DTOSumarioAtividNletivasNelaborados)
            Return AtividadesNaoLetivas(dataInicio, dataTermo, pkProfessor, horaInicioHoraTermo)
        End Function

    End Class

End Namespace
