Imports InovarMais.Core.Shared

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>Data of the weekly occupation map of a room (EB183).</summary>
    Partial Public Class EB183

        ''' <summary>One lesson time of the week: what takes place in the room on each weekday.</summary>
        Partial Public Class Linha
            ''' <summary>
            ''' Tempo is the "start - end" label built in GetDataSource. Each weekday property holds
            ''' that slot's lessons, joined with line breaks. Sala repeats the room name on every
            ''' line.
            ''' </summary>
            Public Property Tempo As String = ""
            Public Property HoraInicio As String = ""
            Public Property HoraTermo As String = ""
            Public Property Segunda As String = ""
            Public Property Terca As String = ""
            Public Property Quarta As String = ""
            Public Property Quinta As String = ""
            Public Property Sexta As String = ""
            Public Property Sabado As String = ""
            Public Property Sala As String = ""
        End Class

        ''' <summary>The Monday (Key) and Sunday (Value) of the ISO week of the date given.</summary>
        Public Shared Function GetISOWeekOfYear_(data As Date) As KeyValuePair(Of Date, Date)
            ' DayOfWeek numbers Sunday as 0. Mapping it to 7 gives ISO numbering, Monday 1 to
            ' Sunday 7, which matches the isodow used in GetDataSource.
            Dim dia = If(data.DayOfWeek = DayOfWeek.Sunday, 7, CInt(data.DayOfWeek))
            ' For a Wednesday, dia is 3, so the date moves back 2 days. For a Sunday, dia is 7, so
            ' it moves back 6 days to the Monday before it, not forward to the next one.
            Dim segunda = data.Date.AddDays(1 - dia)
            Return New KeyValuePair(Of Date, Date)(segunda, segunda.AddDays(6))
        End Function

        ''' <summary>
        ''' The weekly occupation of a room (horario.fk_sala) on the weekdays between the two dates
        ''' (Monday to Friday, and Saturday when comSabado): one line per lesson time, each weekday
        ''' with "class - subject (teacher)" of the lessons there. With temProfissional the timetables
        ''' of the professional courses (profissional.horario) count too; nomeAbreviado writes the
        ''' teachers' short names. anoCurricular123 names the professional classes by curricular year
        ''' 1, 2, 3 instead of the school year.
        ''' </summary>
        Public Shared Function GetDataSource(dataInicio As Date, dataTermo As Date, idSala As Integer, nomeSala As String, comSabado As Boolean, anoLetivo As String,
                                             formato As DownloadContentType, temProfissional As Boolean, sala As String, nomeAbreviado As Boolean, anoCurricular123 As Boolean) As List(Of Linha)
            ' dias collects the ISO weekday numbers that the date range covers. The loop stops
            ' after 7 distinct days, because a longer range adds nothing new. If dataTermo is
            ' before dataInicio, the set stays empty: every lesson is skipped, but a line is still
            ' produced for each time slot.
            Dim dias As New HashSet(Of Integer)
            Dim d = dataInicio.Date
            While d <= dataTermo.Date AndAlso dias.Count < 7
                dias.Add(If(d.DayOfWeek = DayOfWeek.Sunday, 7, CInt(d.DayOfWeek)))
                d = d.AddDays(1)
            End While
            ' Saturday (6) is kept only when comSabado is set. Sunday (7) is always removed
            ' because Linha has no Sunday column.
            If Not comSabado Then dias.Remove(6)
            dias.Remove(7)
            ' In the regular timetables h.dia is a date, turned into an ISO weekday with
            ' extract(isodow). A null day becomes 0, which is never in dias, so such lessons are
            ' dropped later. The subject falls back to the non-teaching activity's description.
            ' With @abr, the teacher's short name is used when it is not empty.
            Dim sqlText = "SELECT coalesce(extract(isodow from h.dia)::int, 0) AS dia, coalesce(h.horainicio, '') AS horainicio, coalesce(h.horatermo, '') AS horatermo, " &
                          "trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS turma, " &
                          "coalesce(nullif(ds.nomereduzido, ''), ds.nomeextenso, an.descricao, '') AS disciplina, " &
                          "CASE WHEN @abr THEN coalesce(nullif(p.nomereduzido, ''), p.nome, '') ELSE coalesce(p.nome, '') END AS professor " &
                          "FROM horario h LEFT JOIN turma t ON t.pk_turma = h.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano " &
                          "LEFT JOIN disciplina ds ON ds.pk_disciplina = h.fk_disciplina LEFT JOIN actividadenaolectiva an ON an.pk_actividadenaolectiva = h.fk_actividadenaolectiva " &
                          "LEFT JOIN professor p ON p.pk_professor = h.fk_professor WHERE h.fk_sala = @s"
            If temProfissional Then
                ' The professional timetables already store h.dia as a number and use it as it is.
                ' The class label is the curricular year (@a123) or fk_ano, then ".º" and the
                ' designation. UNION ALL matches columns by position and keeps duplicate rows.
                sqlText &= " UNION ALL SELECT coalesce(h.dia, 0), coalesce(h.horainicio, ''), coalesce(h.horatermo, ''), " &
                           "trim(CASE WHEN @a123 THEN coalesce(t.anocurricular::varchar, '') ELSE coalesce(t.fk_ano::varchar, '') END || '.º ' || coalesce(t.designacao, '')), " &
                           "coalesce(h.disciplina, ''), CASE WHEN @abr THEN coalesce(nullif(p.nomereduzido, ''), p.nome, '') ELSE coalesce(p.nome, '') END " &
                           "FROM profissional.horario h LEFT JOIN profissional.turma t ON t.pk_turma = h.fk_turma LEFT JOIN professor p ON p.pk_professor = h.fk_professor WHERE h.fk_sala = @s"
            End If
            ' The positional ORDER BY sorts by start, end and day. The a123 parameter is passed
            ' even when the professional part is absent from the text.
            Dim dt = Db.Q(sqlText & " ORDER BY 2, 3, 1", "s", idSala, "abr", nomeAbreviado, "a123", anoCurricular123)
            Dim linhas As New List(Of Linha)
            ' There is one Linha per distinct start|end pair, ordered by that string key, so slots
            ' sort as text. A slot whose lessons all fall on excluded days still yields a line,
            ' with every weekday empty.
            For Each g In dt.Rows.Cast(Of DataRow)().GroupBy(Function(r) Db.Str(r, "horainicio") & "|" & Db.Str(r, "horatermo")).OrderBy(Function(x) x.Key)
                Dim primeira = g.First()
                ' The room label is nomeSala when given, else the sala argument.
                Dim l As New Linha With {.HoraInicio = Db.Str(primeira, "horainicio"), .HoraTermo = Db.Str(primeira, "horatermo"), .Sala = If(String.IsNullOrEmpty(nomeSala), sala, nomeSala)}
                l.Tempo = l.HoraInicio & " - " & l.HoraTermo
                For Each r In g
                    Dim dia = Db.I(r, "dia")
                    ' This drops lessons on days outside the range, on Saturday without comSabado,
                    ' on Sunday, or with day 0.
                    If Not dias.Contains(dia) Then Continue For
                    ' For example, class "7.º A", subject "MAT" and no teacher give "7.º A - MAT".
                    ' With a teacher, the name is appended in parentheses.
                    Dim texto = Db.Str(r, "turma") & " - " & Db.Str(r, "disciplina") & If(Db.Str(r, "professor") = "", "", " (" & Db.Str(r, "professor") & ")")
                    Select Case dia
                        Case 1 : l.Segunda = Junta(l.Segunda, texto)
                        Case 2 : l.Terca = Junta(l.Terca, texto)
                        Case 3 : l.Quarta = Junta(l.Quarta, texto)
                        Case 4 : l.Quinta = Junta(l.Quinta, texto)
                        Case 5 : l.Sexta = Junta(l.Sexta, texto)
                        Case 6 : l.Sabado = Junta(l.Sabado, texto)
                    End Select
                Next
                linhas.Add(l)
            Next
            Return linhas
        End Function

        ''' <summary>
        ''' Several lessons in the same room, slot and weekday are stacked in one cell, separated by
        ''' Environment.NewLine.
        ''' </summary>
        Private Shared Function Junta(atual As String, texto As String) As String
            Return If(String.IsNullOrEmpty(atual), texto, atual & Environment.NewLine & texto)
        End Function

    End Class

    ''' <summary>The identification sheet of a pupil (EB231): one report per pupil with his personal, family and enrolment data.</summary>
    Partial Public Class EB231

        ''' <summary>
        ''' These are the parameter names set on every sheet. Both GetReportEmpty and GetReport
        ''' assign each of them, so the report never lacks one. A value that was not found is "".
        ''' </summary>
        Private Shared ReadOnly Campos As String() = {"Nome", "NumeroProcesso", "DataNascimento", "Sexo", "TipoDocumento", "NumeroDocumento", "ValidadeDocumento", "NIF",
                                                     "NumeroUtenteSaude", "NumeroSegurancaSocial", "Morada", "CodigoPostal", "Freguesia", "Concelho", "Naturalidade", "Nacionalidade",
                                                     "Telefone", "Telemovel", "Email", "Pai", "TelemovelPai", "EmailPai", "Mae", "TelemovelMae", "EmailMae",
                                                     "EncarregadoEducacao", "Turma", "NumeroTurma", "AnoLetivo"}

        ''' <summary>
        ''' A new report object is built on each call, so sheets of different pupils share no
        ''' parameter values.
        ''' </summary>
        Private Shared Function NovoRelatorio() As Telerik.Reporting.Report
            Dim r As New Telerik.Reporting.Report With {.Name = "EB231", .DocumentName = "Ficha de identificação do Aluno"}
            Return r
        End Function

        ''' <summary>The sheet with every field blank, to fill in by hand.</summary>
        Public Shared Function GetReportEmpty() As Telerik.Reporting.Report
            Dim r = NovoRelatorio()
            For Each c In Campos
                r.ReportParameters(c).Value = ""
            Next
            Return r
        End Function

        ''' <summary>The sheet of a pupil, with his enrolment of the school year given.</summary>
        Public Shared Function GetReport(idAluno As Integer, anoLectivo As Integer) As Telerik.Reporting.Report
            Dim r = NovoRelatorio()
            ' The document number is the first non-empty value of bi, cedula, passaporte and
            ' outrodocident. The postal code is cp4, then "-" and cp3 only when cp3 is not null,
            ' then the locality. For example, "1000", "001" and a locality give "1000-001 "
            ' followed by the locality. The municipality is matched on the first four characters
            ' of the residence parish code. Naturalidade comes from a second join to the parishes.
            Dim dt = Db.Q("SELECT coalesce(a.nome, '') AS nome, coalesce(a.numeroprocesso, 0) AS processo, to_char(a.nascimento, 'DD-MM-YYYY') AS nascimento, coalesce(a.sexo, '') AS sexo, " &
                          "coalesce(ti.designacao, '') AS tipodoc, coalesce(nullif(a.bi::varchar, ''), nullif(a.cedula, ''), nullif(a.passaporte, ''), a.outrodocident, '') AS doc, " &
                          "to_char(a.validadedocident, 'DD-MM-YYYY') AS validade, coalesce(a.nfiscal::varchar, '') AS nif, coalesce(a.numsigo, '') AS utente, coalesce(a.n_benef, '') AS segsocial, " &
                          "coalesce(a.residencia, '') AS morada, trim(coalesce(cp.cp4, '') || CASE WHEN cp.cp3 IS NULL THEN '' ELSE '-' || cp.cp3 END || ' ' || coalesce(cp.localidade, '')) AS cp, " &
                          "coalesce(fr.freguesia, '') AS freguesia, coalesce(co.concelho, '') AS concelho, coalesce(fn.freguesia, '') AS naturalidade, coalesce(na.nacionalidade, '') AS nacionalidade, " &
                          "coalesce(a.telefone1, '') AS telefone, coalesce(a.telemovel, '') AS telemovel, coalesce(a.email, '') AS email, " &
                          "coalesce(a.pai, '') AS pai, coalesce(a.telemovel_pai, '') AS telemovelpai, coalesce(a.email_pai, '') AS emailpai, " &
                          "coalesce(a.mae, '') AS mae, coalesce(a.telemovel_mae, '') AS telemovelmae, coalesce(a.email_mae, '') AS emailmae " &
                          "FROM identaluno a LEFT JOIN z_tipoidentificacao ti ON ti.pk_z_tipoidentificacao = a.id_tipodocident " &
                          "LEFT JOIN codigopostal cp ON cp.pk_codigopostal = a.id_codigo_postal LEFT JOIN freguesias_misi fr ON fr.pk_freguesias_misi = a.id_freguesia_residencia " &
                          "LEFT JOIN concelhos_misi co ON co.codigo = left(fr.codigo, 4) LEFT JOIN freguesias_misi fn ON fn.pk_freguesias_misi = a.id_naturalidade " &
                          "LEFT JOIN nacionalidade_misi na ON na.pk_nacionalidade_misi = a.id_nacionalidade WHERE a.pk_identaluno = @a", "a", idAluno)
            ' As in EB173, only the pupil's latest enrolment in that school year is taken. When
            ' there is none, the class, class number and guardian are left blank.
            Dim m = Db.Q("SELECT m.fk_turma, coalesce(m.numeroordemturma, 0) AS numero, coalesce(ee.nome, '') AS encarregado FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                         "LEFT JOIN encarregadoeducacao ee ON ee.pk_encarregadoeducacao = m.fk_encarregadoeducacao " &
                         "WHERE m.fk_aluno = @a AND t.anolectivo = @l ORDER BY m.pk_matricula DESC LIMIT 1", "a", idAluno, "l", anoLectivo)
            ' v holds only the values actually found. Any key missing from it becomes "" in the
            ' loop at the end.
            Dim v As New Dictionary(Of String, Object)
            If dt.Rows.Count > 0 Then
                Dim a = dt.Rows(0)
                v("Nome") = Db.Str(a, "nome") : v("NumeroProcesso") = Db.I(a, "processo").ToString() : v("DataNascimento") = Db.Str(a, "nascimento")
                v("Sexo") = Db.Str(a, "sexo") : v("TipoDocumento") = Db.Str(a, "tipodoc") : v("NumeroDocumento") = Db.Str(a, "doc")
                v("ValidadeDocumento") = Db.Str(a, "validade") : v("NIF") = Db.Str(a, "nif") : v("NumeroUtenteSaude") = Db.Str(a, "utente")
                v("NumeroSegurancaSocial") = Db.Str(a, "segsocial") : v("Morada") = Db.Str(a, "morada") : v("CodigoPostal") = Db.Str(a, "cp")
                v("Freguesia") = Db.Str(a, "freguesia") : v("Concelho") = Db.Str(a, "concelho") : v("Naturalidade") = Db.Str(a, "naturalidade")
                v("Nacionalidade") = Db.Str(a, "nacionalidade") : v("Telefone") = Db.Str(a, "telefone") : v("Telemovel") = Db.Str(a, "telemovel")
                v("Email") = Db.Str(a, "email") : v("Pai") = Db.Str(a, "pai") : v("TelemovelPai") = Db.Str(a, "telemovelpai") : v("EmailPai") = Db.Str(a, "emailpai")
                v("Mae") = Db.Str(a, "mae") : v("TelemovelMae") = Db.Str(a, "telemovelmae") : v("EmailMae") = Db.Str(a, "emailmae")
            End If
            If m.Rows.Count > 0 Then
                v("EncarregadoEducacao") = Db.Str(m.Rows(0), "encarregado")
                v("Turma") = (New TurmaService).DaNomeTurmaComAno(Db.I(m.Rows(0), "fk_turma"), True)
                v("NumeroTurma") = Db.I(m.Rows(0), "numero").ToString()
            End If
            ' The school year is always filled, even when the pupil or enrolment is not found:
            ' year N gives "N/N+1".
            v("AnoLetivo") = anoLectivo & "/" & (anoLectivo + 1)
            For Each c In Campos
                r.ReportParameters(c).Value = If(v.ContainsKey(c), v(c), "")
            Next
            Return r
        End Function

    End Class

End Namespace
