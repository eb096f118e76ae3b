Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The absences of the students of a class in the modules of a subject (P040):
        ''' NumOrdemTurma, Nome, NomeM1..NomeM14 (the modules), F_Tempos_M1..14 and F_Horas_M1..14
        ''' (lesson times and hours missed in each), Total_T, Total_H.
        ''' </summary>
        Public Function ImprimirMapa040(idTurma As Integer, idDisciplina As Integer, nomeDisciplina As String, minutosTempo As Double, idComponente As Integer, porHoraInicioFim As Boolean) As DataTable
            ' The column specs follow the fixed layout the report expects: order number and name,
            ' then fourteen module-name slots, fourteen lesson-time slots, fourteen hour slots,
            ' and the two totals. Their order must match the slot indexes filled below.
            Dim cols As New List(Of String) From {"NumOrdemTurma:Int32", "Nome"}
            For i = 1 To 14 : cols.Add("NomeM" & i) : Next
            For i = 1 To 14 : cols.Add("F_Tempos_M" & i & ":Double") : Next
            For i = 1 To 14 : cols.Add("F_Horas_M" & i & ":Double") : Next
            cols.Add("Total_T:Double") : cols.Add("Total_H:Double")
            Dim dt = NovaTabela("Mapa040", cols.ToArray())
            ' The subject's modules in this class are read once, ordered by number then code.
            ' DISTINCT drops repeats, and the result is capped at 14 because the table has exactly
            ' fourteen module slots. The module at list position i-1 fills slot i for every
            ' student.
            Dim modulos = PQ("SELECT DISTINCT mo.pk_modulocurricular, mo.codigo, mo.numero, mo.designacao FROM distribuicaomodulo dm JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular " &
                             "JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = dm.fk_ofertacurricular WHERE x.fk_turma = @t AND x.pk_disciplina = @d ORDER BY mo.numero, mo.codigo LIMIT 14",
                             "t", idTurma, "d", idDisciplina).Rows.Cast(Of DataRow)().ToList()
            ' Unrecovered absences are counted per student and module under the key
            ' "student_module". For example, student 12 with three absences in module 7 gives
            ' faltas("12_7") = 3. Absences whose lesson has no module are grouped under module 0,
            ' which matches none of the listed modules, so they appear in no slot and in neither
            ' total.
            Dim faltas As New Dictionary(Of String, Double)
            For Each r As DataRow In PQ("SELECT m.fk_aluno, coalesce(dm.fk_modulocurricular, 0) AS modulo, count(*) AS n " & SqlFaltas &
                                       "WHERE m.fk_turma = @t AND x.pk_disciplina = @d AND NOT ttf.recuperada GROUP BY 1, 2", "t", idTurma, "d", idDisciplina).Rows
                faltas(RI(r, "fk_aluno") & "_" & RI(r, "modulo")) = RD(r, "n")
            Next
            ' Each student on the class roster gets one row, so a student with no absences still
            ' appears with zeros in every slot.
            For Each a As DataRow In AlunosPauta(idTurma, False).Rows
                Dim row = dt.NewRow()
                row("NumOrdemTurma") = RI(a, "numeroordemturma") : row("Nome") = RS(a, "nome")
                ' The lesson times are summed across the slots and converted to hours once at the
                ' end. Because of this, Total_H is not the sum of the separately rounded slot
                ' hours.
                Dim tt As Double = 0
                For i = 1 To 14
                    Dim t As Double = 0
                    ' Slots beyond the number of modules found get an empty name and zero times.
                    ' With five modules, for example, slots 6 to 14 are blank and 0, so every
                    ' column always has a value.
                    If i <= modulos.Count Then
                        row("NomeM" & i) = NomeModulo(modulos(i - 1))
                        Dim k = RI(a, "fk_aluno") & "_" & RI(modulos(i - 1), "pk_modulocurricular")
                        t = If(faltas.ContainsKey(k), faltas(k), 0)
                    Else
                        row("NomeM" & i) = ""
                    End If
                    row("F_Tempos_M" & i) = t
                    ' Hours are times × minutes per time / 60, rounded to two places. For example,
                    ' 3 times of 50 minutes gives 150 / 60 = 2.5 hours.
                    row("F_Horas_M" & i) = Math.Round(t * minutosTempo / 60, 2)
                    tt += t
                Next
                row("Total_T") = tt : row("Total_H") = Math.Round(tt * minutosTempo / 60, 2)
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

        ''' <summary>The absences (not made up) of the class's enrolments given, per student and module, in lesson times and hours (P041).</summary>
        Public Function ImprimirMapa041(idTurma As Integer, matriculas As List(Of Integer), ordemNatural As Boolean, minutosTempo As Double, porHoraInicioFim As Boolean) As DataTable
            ' The values in the Rows.Add call below must follow this column order exactly.
            Dim dt = NovaTabela("FaltasAlunoModulo", "NumOrdem:Int32", "Processo:Int32", "Nome", "Disciplina", "Modulo", "Tempos:Int32", "Horas:Double")
            ' One lesson time each, in hours: by the absence's (or lesson's) start and end when the lessons are summarised so, else by the minutes of a time.
            Dim horas = "(CASE WHEN @hif AND coalesce(ttf.horainicio, ps.horainicio, '') ~ '^[0-9]{1,2}:[0-9]{2}$' AND coalesce(ttf.horatermo, ps.horafim, '') ~ '^[0-9]{1,2}:[0-9]{2}$' " &
                        "THEN extract(epoch FROM (coalesce(ttf.horatermo, ps.horafim)::time - coalesce(ttf.horainicio, ps.horainicio)::time)) / 3600.0 " &
                        "ELSE (CASE WHEN @min::float8 <= 1.5 THEN @min::float8 * 60 ELSE @min::float8 END) / 60.0 END)"
            ' The hour expression handles two cases. When @hif is set and both the start and end
            ' look like H:MM or HH:MM, one time counts as end minus start: 09:00 to 10:30 is 5400
            ' s / 3600 = 1.5 h. Otherwise a minutes value of at most 1.5 is read as hours and
            ' turned into minutes first, so 0.75 becomes 45 min, then 0.75 h, while 50 becomes 50
            ' / 60 ≈ 0.83 h. A null recovered flag counts as not recovered. Subjects follow their
            ' offer order, and modules follow either number/code or the distribution order.
            For Each r As DataRow In PQ("SELECT coalesce(m.numeroordemturma, 0) AS numeroordemturma, coalesce(i.numeroprocesso, 0) AS numeroprocesso, coalesce(i.nome, '') AS nome, x.nomeextenso, " &
                                       "mo.codigo, mo.numero, mo.designacao, count(*) AS tempos, sum(" & horas & ") AS horas " & SqlFaltas & "LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                                       "WHERE m.fk_turma = @t AND m.pk_matricula = ANY(@m) AND NOT coalesce(ttf.recuperada, FALSE) " &
                                       "GROUP BY 1, 2, 3, 4, x.ordem, mo.codigo, mo.numero, mo.designacao, dm.ordem ORDER BY 1, 3, x.ordem, 4, " & If(ordemNatural, "mo.numero, mo.codigo", "dm.ordem, mo.numero"),
                                       "t", idTurma, "m", PArr(matriculas), "hif", porHoraInicioFim, "min", minutosTempo).Rows
                ' Tempos is the number of absence rows in the group. Horas is the summed per-time
                ' hours, rounded to two places.
                dt.Rows.Add(RI(r, "numeroordemturma"), RI(r, "numeroprocesso"), RS(r, "nome"), RS(r, "nomeextenso"), NomeModulo(r), RI(r, "tempos"), Math.Round(RD(r, "horas"), 2))
            Next
            Return dt
        End Function

        ''' <summary>The hours given against the planned ones of every class of the school in a school year between two dates (P043): Turma, Disciplina, HorasPrevistas, HorasDadas, Diferenca, Percentagem.</summary>
        Public Function ImprimirMapa043(anoLectivo As Integer, idEscola As Integer, dataDe As Date, dataAte As Date, anoCurricular123 As Boolean, porHoraInicioFim As Boolean, codigoMISI As String) As DataTable
            ' The year's classes of this school, plus those with no school, ordered by
            ' designation.
            Dim turmas = PInts("SELECT pk_turma FROM turma WHERE anolectivo = @a AND (fk_escola = @e OR fk_escola IS NULL) ORDER BY designacao", "a", anoLectivo, "e", idEscola)
            ' An empty subject array means all subjects, and comTurma adds the Turma column. The
            ' minutes per time come from the first class only. When no class is found,
            ' FirstOrDefault passes 0.
            Return HorasPrevistasDadas(turmas.ToArray(), New Integer() {}, dataDe, dataAte, MinutosTurma(turmas.FirstOrDefault()), porHoraInicioFim, True)
        End Function

        ''' <summary>
        ''' Given hours are summed per class and subject from the summaries, then matched against
        ''' the planned load of every subject offered. A null date bound leaves that side of the
        ''' range open.
        ''' </summary>
        Private Function HorasPrevistasDadas(turmas As Integer(), disciplinas As Integer(), dataDe As Date?, dataAte As Date?, minutosTempo As Double, porHoraInicioFim As Boolean, comTurma As Boolean) As DataTable
            ' There are two layouts, with or without a leading Turma column. The two Rows.Add
            ' calls below must match the one that was chosen.
            Dim dt = If(comTurma, NovaTabela("HorasPrevistasDadas", "Turma", "Disciplina", "HorasPrevistas:Double", "HorasDadas:Double", "Diferenca:Double", "Percentagem:Double"),
                        NovaTabela("HorasPrevistasDadas", "Disciplina", "HorasPrevistas:Double", "HorasDadas:Double", "Diferenca:Double", "Percentagem:Double"))
            Dim dadas As New Dictionary(Of String, Double)
            ' Casting the bound to timestamp lets a Nothing parameter switch the filter off.
            ' Comparing with the end date + 1 keeps summaries from the whole of the last day. The
            ' hif and min parameters are bound for the hour expression of the shared summary SQL.
            For Each r As DataRow In PQ("SELECT ps.fk_turma, x.pk_disciplina, sum(" & SqlHorasSumario & ") AS h " & SqlSumarios &
                                       "WHERE ps.fk_turma = ANY(@t) AND (@de::timestamp IS NULL OR ps.datasumario >= @de::date) AND (@ate::timestamp IS NULL OR ps.datasumario < @ate::date + 1) GROUP BY 1, 2",
                                       "t", turmas, "de", If(dataDe.HasValue, CObj(dataDe.Value), Nothing), "ate", If(dataAte.HasValue, CObj(dataAte.Value), Nothing), "hif", porHoraInicioFim, "min", minutosTempo).Rows
                dadas(RI(r, "fk_turma") & "_" & RI(r, "pk_disciplina")) = RD(r, "h")
            Next
            ' Rows are driven by the offered subjects rather than by the summaries, so a planned
            ' subject with no summary still appears with 0 given hours. When @d is empty,
            ' cardinality 0 keeps every subject.
            For Each r As DataRow In PQ("SELECT x.*, t.designacao AS turma FROM (" & SqlDisciplinasOferta & "WHERE oc.fk_turma = ANY(@t) AND (cardinality(@d::int[]) = 0 OR d.pk_disciplina = ANY(@d))) x " &
                                       "JOIN turma t ON t.pk_turma = x.fk_turma ORDER BY t.designacao, x.ordem, x.nomeextenso", "t", turmas, "d", disciplinas).Rows
                Dim k = RI(r, "fk_turma") & "_" & RI(r, "pk_disciplina")
                ' A class and subject with no summaries takes 0 given hours from the dictionary.
                Dim prev = RD(r, "cargahoraria"), dadasH = Math.Round(If(dadas.ContainsKey(k), dadas(k), 0), 2)
                ' The percentage has one decimal, and a planned load of 0 or less gives 0 instead
                ' of dividing by zero. For example, 45 given of 60 planned gives 75.0, and the
                ' difference column gives -15.
                Dim perc = If(prev > 0, Math.Round(dadasH * 100 / prev, 1), 0)
                If comTurma Then
                    dt.Rows.Add(RS(r, "turma"), RS(r, "nomeextenso"), prev, dadasH, Math.Round(dadasH - prev, 2), perc)
                Else
                    dt.Rows.Add(RS(r, "nomeextenso"), prev, dadasH, Math.Round(dadasH - prev, 2), perc)
                End If
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The state of the modules of some subjects in every class of the school in a school
        ''' year (P044): Turma, Disciplina, Modulos, ModulosAvaliados, AlunosComModulosEmAtraso.
        ''' </summary>
        Public Function ImprimirMapa044(anoLectivo As Integer, idEscola As Integer, disciplinas As List(Of Integer), anoCurricular123 As Boolean) As DataTable
            Dim dt = NovaTabela("Mapa044", "Turma", "Disciplina", "Modulos:Int32", "ModulosAvaliados:Int32", "AlunosComModulosEmAtraso:Int32")
            ' For each class and subject, the query computes three counts. Modulos counts the
            ' distinct distributed modules. Avaliados counts those with at least one enrolment
            ' line holding a non-empty grade. Atraso counts the class's distinct students who have
            ' at least one module of that subject without a numeric grade (dot or comma decimal)
            ' of at least 9.5. So "9,5" becomes 9.5 and passes, while "9.4", "NA" or no line at
            ' all counts as late.
            For Each r As DataRow In PQ("SELECT t.designacao AS turma, x.nomeextenso, count(DISTINCT dm.pk_distribuicaomodulo) AS modulos, " &
                                       "count(DISTINCT dm.pk_distribuicaomodulo) FILTER (WHERE EXISTS (SELECT 1 FROM linhamatriculamodulo l WHERE l.fk_distribuicaomodulo = dm.pk_distribuicaomodulo AND coalesce(l.nota, '') <> '')) AS avaliados, " &
                                       "(SELECT count(DISTINCT m.fk_aluno) FROM matricula m WHERE m.fk_turma = t.pk_turma AND EXISTS (SELECT 1 FROM distribuicaomodulo d2 JOIN ofertacurricular o2 ON o2.pk_ofertacurricular = d2.fk_ofertacurricular " &
                                       "  JOIN distribuicaocurricular dc2 ON dc2.pk_distribuicaocurricular = o2.fk_distribuicaocurricular JOIN matrizcurricular mc2 ON mc2.pk_matrizcurricular = dc2.fk_matrizcurricular " &
                                       "  WHERE o2.fk_turma = t.pk_turma AND mc2.fk_disciplina = x.pk_disciplina AND NOT EXISTS (SELECT 1 FROM linhamatriculamodulo l JOIN linhamatricula lm ON lm.pk_linhamatricula = l.fk_linhamatricula " &
                                       "  WHERE l.fk_distribuicaomodulo = d2.pk_distribuicaomodulo AND lm.fk_matricula = m.pk_matricula AND l.nota ~ '^[0-9]+([.,][0-9]+)?$' AND replace(l.nota, ',', '.')::numeric >= 9.5))) AS atraso " &
                                       "FROM distribuicaomodulo dm JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = dm.fk_ofertacurricular JOIN turma t ON t.pk_turma = x.fk_turma " &
                                       "WHERE t.anolectivo = @a AND (t.fk_escola = @e OR t.fk_escola IS NULL) AND x.pk_disciplina = ANY(@d) " &
                                       "GROUP BY t.pk_turma, t.designacao, x.pk_disciplina, x.nomeextenso ORDER BY 1, 2", "a", anoLectivo, "e", idEscola, "d", PArr(disciplinas)).Rows
                dt.Rows.Add(RS(r, "turma"), RS(r, "nomeextenso"), RI(r, "modulos"), RI(r, "avaliados"), RI(r, "atraso"))
            Next
            Return dt
        End Function

        ''' <summary>The summaries of a teacher's non-teaching activity (cargo) in a school year (P047): Data, HoraInicio, HoraTermo, Actividade, Turma.</summary>
        Public Function ImprimirMapa047(idProfessor As Integer, idCargo As Integer, anoLectivo As Integer) As DataTable
            Dim dt = NovaTabela("Mapa047", "Data", "HoraInicio", "HoraTermo", "Actividade", "Turma")
            ' Each activity summary becomes one row, in the teacher, date and start-time order of
            ' Actividades. The date is formatted by Data.
            For Each r As DataRow In Actividades(idProfessor, idCargo, anoLectivo).Rows
                dt.Rows.Add(Data(RDN(r, "data")), RS(r, "horainicio"), RS(r, "horatermo"), RS(r, "actividade"), RS(r, "turma"))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The school year anoLectivo N covers 1 September of N up to, but not including, 1
        ''' September of N+1. A professor or cargo id of 0 disables that filter. The LEFT JOINs keep
        ''' summaries that lack an activity, teacher or class, giving '' for the missing names.
        ''' </summary>
        Private Function Actividades(idProfessor As Integer, idCargo As Integer, anoLectivo As Integer) As DataTable
            Return PQ("SELECT s.fk_professor, coalesce(p.nome, '') AS professor, s.data, s.horainicio, s.horatermo, coalesce(a.descricao, '') AS actividade, coalesce(t.designacao, '') AS turma " &
                      "FROM sumarioactividadenaolectiva s LEFT JOIN actividadenaolectiva a ON a.pk_actividadenaolectiva = s.fk_actividadenaolectiva " &
                      "LEFT JOIN professor p ON p.pk_professor = s.fk_professor LEFT JOIN turma t ON t.pk_turma = s.fk_turma " &
                      "WHERE (@p = 0 OR s.fk_professor = @p) AND (@c = 0 OR s.fk_actividadenaolectiva = @c) AND s.data >= @de AND s.data < @ate ORDER BY p.nome, s.data, s.horainicio",
                      "p", idProfessor, "c", idCargo, "de", New Date(anoLectivo, 9, 1), "ate", New Date(anoLectivo + 1, 9, 1))
        End Function

        ''' <summary>The teachers with summaries of a non-teaching activity (cargo) in a school year (P045): Professor, Actividade, NumeroSumarios, Horas.</summary>
        Public Function ImprimirMapa45(idCargo As Integer, anoLectivo As Integer, idEscola As Integer, anoCurricular123 As Boolean, codigoMISI As String) As DataTable
            Dim dt = NovaTabela("Mapa45", "Professor", "Actividade", "NumeroSumarios:Int32", "Horas:Double")
            ' All teachers (id 0) are read and grouped by teacher name and activity text, joined
            ' with "#" into one key.
            For Each g In Actividades(0, idCargo, anoLectivo).Rows.Cast(Of DataRow)().GroupBy(Function(r) RS(r, "professor") & "#" & RS(r, "actividade"))
                ' Only summaries with both times present add hours, through
                ' CalculaDiferencaEntreHoras. The others add 0 but still count in NumeroSumarios.
                Dim horas = g.Sum(Function(r) If(RS(r, "horainicio") <> "" AndAlso RS(r, "horatermo") <> "", UtilService.CalculaDiferencaEntreHoras(RS(r, "horainicio"), RS(r, "horatermo")).TotalHours, 0))
                dt.Rows.Add(RS(g.First(), "professor"), RS(g.First(), "actividade"), g.Count(), Math.Round(horas, 2))
            Next
            Return dt
        End Function

        ''' <summary>The hours a teacher taught in a school year per class and subject (P046): Turma, Disciplina, Tempos, Horas.</summary>
        Public Function ImprimirMapa46(idProfessor As Integer, anoLectivo As Integer, idEscola As Integer, anoCurricular123 As Boolean, codigoMISI As String) As DataTable
            Dim dt = NovaTabela("Mapa46", "Turma", "Disciplina", "Tempos:Int32", "Horas:Double")
            ' Lesson times are the summed numerotempos, with a null counting as 1. This map binds
            ' hif True and min 45 instead of taking them from parameters. x.ordem is grouped so
            ' that it can order the subjects within each class.
            For Each r As DataRow In PQ("SELECT t.designacao AS turma, x.nomeextenso, sum(coalesce(ps.numerotempos, 1)) AS tempos, sum(" & SqlHorasSumario & ") AS horas " & SqlSumarios &
                                       "JOIN turma t ON t.pk_turma = ps.fk_turma LEFT JOIN anolectivo al ON al.ano = t.anolectivo WHERE ps.fk_professor = @p AND t.anolectivo = @a " &
                                       "AND (t.fk_escola = @e OR t.fk_escola IS NULL) GROUP BY 1, 2, x.ordem ORDER BY 1, x.ordem", "p", idProfessor, "a", anoLectivo, "e", idEscola,
                                       "hif", True, "min", 45.0).Rows
                dt.Rows.Add(RS(r, "turma"), RS(r, "nomeextenso"), RI(r, "tempos"), Math.Round(RD(r, "horas"), 2))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The absences of the students of a class over the course offer's three classes, per
        ''' subject of the list ("id#name" entries; "0#" fillers) (P038): NumProcesso, Nome, then
        ''' Disc1..DiscN with the lesson times missed in each subject.
        ''' </summary>
        Public Function ImprimirMapaFaltasTriAnual(disciplinas As List(Of String), idTurma As Integer, turmas As List(Of Integer), porHoraInicioFim As Boolean) As DataTable
            ' A null list is treated as empty, which leaves only NumProcesso and Nome. Each entry,
            ' "0#" fillers included, gets its own Disc column in list order, so positions stay
            ' aligned with the caller's list.
            Dim lista = If(disciplinas, New List(Of String))
            Dim cols As New List(Of String) From {"NumProcesso:Int32", "Nome"}
            For i = 1 To lista.Count : cols.Add("Disc" & i & ":Int32") : Next
            Dim dt = NovaTabela("FaltasTriAnual", cols.ToArray())
            ' Non-positive class ids are dropped, and the main class is added when it is missing.
            ' Absences are counted across all these classes, keyed by student and subject, while
            ' rows come only from the roster of idTurma.
            Dim lt = If(turmas, New List(Of Integer)).Where(Function(t) t > 0).ToList()
            If Not lt.Contains(idTurma) Then lt.Add(idTurma)
            Dim faltas As New Dictionary(Of String, Integer)
            For Each r As DataRow In PQ("SELECT m.fk_aluno, x.pk_disciplina, count(*) AS n " & SqlFaltas & "WHERE m.fk_turma = ANY(@t) AND NOT ttf.recuperada GROUP BY 1, 2", "t", lt.ToArray()).Rows
                faltas(RI(r, "fk_aluno") & "_" & RI(r, "pk_disciplina")) = RI(r, "n")
            Next
            For Each a As DataRow In AlunosPauta(idTurma, False).Rows
                Dim row = dt.NewRow()
                row("NumProcesso") = RI(a, "numeroprocesso") : row("Nome") = RS(a, "nome")
                For i = 0 To lista.Count - 1
                    ' The subject id is the text before the first "#". For example,
                    ' "17#Matemática" gives "17" and the key "12_17". A filler "0#" gives "0".
                    Dim idD = lista(i).Split("#"c)(0)
                    Dim k = RI(a, "fk_aluno") & "_" & idD
                    row("Disc" & (i + 1)) = If(faltas.ContainsKey(k), faltas(k), 0)
                Next
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The absences of a student between two dates for the letter to the guardians (P021):
        ''' Disciplina (with the module when separaPorModulos), Total, FI (unjustified), Datas
        ''' ("dd-MM-yyyy[type]" list), Horas, Percentagem (of the hours given), FJ (justified);
        ''' recovered absences only with incluirRecuperadas.
        ''' </summary>
        Public Function ImprimirComunicadoFaltasAluno(idAluno As Integer, idMatricula As Integer, dataDe As Date, dataAte As Date, incluirRecuperadas As Boolean, incluirDiscApoio As Boolean,
                                                     separaPorModulos As Boolean, numeracaoANQ As Boolean, totalPorAnoLectivo As Boolean, porHoraInicioFim As Boolean, tipoMXPortaria235 As Boolean) As DataTable
            Dim dt = NovaTabela("ComunicadoFaltas", "Disciplina", "Total:Int32", "FI:Int32", "Datas", "Horas:Double", "Percentagem:Double", "FJ:Int32")
            ' The class comes from the enrolment, and its minutes per time convert absence counts
            ' into hours below.
            Dim idTurma = PInt("SELECT fk_turma FROM matricula WHERE pk_matricula = @m", "m", idMatricula)
            Dim minutos = MinutosTurma(idTurma)
            ' The end date is inclusive through + 1 day. Recovered absences are kept only when
            ' @rec is set. A missing type reads as "F", and every type is uppercased so the "FJ"
            ' comparisons below match.
            Dim rows = PQ("SELECT x.pk_disciplina, x.nomeextenso, x.ordem, mo.codigo, mo.numero, mo.designacao, lf.datafalta, upper(coalesce(tf.abreviatura, 'F')) AS tipo " & SqlFaltas &
                          "WHERE m.pk_matricula = @m AND lf.datafalta >= @de AND lf.datafalta < @ate::date + 1 AND (@rec OR NOT ttf.recuperada) ORDER BY x.ordem, x.nomeextenso, lf.datafalta",
                          "m", idMatricula, "de", dataDe, "ate", dataAte, "rec", incluirRecuperadas)
            ' Given hours per subject for the whole class, with no date limit, serve as the
            ' denominator of Percentagem.
            Dim dadas As New Dictionary(Of Integer, Double)
            For Each r As DataRow In PQ("SELECT x.pk_disciplina, sum(" & SqlHorasSumario & ") AS h " & SqlSumarios & "WHERE ps.fk_turma = @t GROUP BY 1", "t", idTurma, "hif", porHoraInicioFim, "min", minutos).Rows
                dadas(RI(r, "pk_disciplina")) = RD(r, "h")
            Next
            ' Rows are grouped by subject name, or by "subject - module" when separaPorModulos is
            ' set. GroupBy keeps first-appearance order, so groups follow the query's subject
            ' order. The subject id is taken from the group's first row.
            For Each g In rows.Rows.Cast(Of DataRow)().GroupBy(Function(r) If(separaPorModulos, RS(r, "nomeextenso") & " - " & NomeModulo(r), RS(r, "nomeextenso")))
                Dim idD = RI(g.First(), "pk_disciplina")
                ' For example, 4 absences of 50 minutes give 200 / 60 = 3.33 hours. With 100 given
                ' hours, Percentagem is 3.3.
                Dim horas = Math.Round(g.Count() * minutos / 60, 2)
                ' Total counts every absence. FI counts every type other than "FJ", so a plain "F"
                ' is unjustified. The Datas entries are "date[type]", kept distinct and joined
                ' with " ; ". Percentagem is 0 when the subject has no given hours.
                dt.Rows.Add(g.Key, g.Count(), g.Count(Function(r) RS(r, "tipo") <> "FJ"), String.Join(" ; ", g.Select(Function(r) Data(RDN(r, "datafalta")) & "[" & RS(r, "tipo") & "]").Distinct()),
                            horas, If(dadas.ContainsKey(idD) AndAlso dadas(idD) > 0, Math.Round(horas * 100 / dadas(idD), 1), 0), g.Count(Function(r) RS(r, "tipo") = "FJ"))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The course data of the training contract (P022): Curso, Codigo, Portaria, AreaFormacao,
        ''' AnoInicio, AnoFim, CargaHoraria (the hours of the course offer's subjects).
        ''' </summary>
        Public Function ImprimirContratoFormacaoCurso(idCurso As Integer, anoDe As Integer, anoAte As Integer, idEscola As Integer) As DataTable
            Dim dt = NovaTabela("ContratoCurso", "Curso", "Codigo", "Portaria", "AreaFormacao", "AnoInicio:Int32", "AnoFim:Int32", "CargaHoraria:Double")
            ' One row for the course, or none when it is not found. The planned load sums every
            ' matrix entry of the course, with 0 when there are none.
            For Each r As DataRow In PQ("SELECT coalesce(c.designacao, '') AS curso, coalesce(c.codigo, '') AS codigo, coalesce(c.portaria, '') AS portaria, coalesce(a.descricao, '') AS area, " &
                                       "(SELECT coalesce(sum(mc.cargahoraria), 0) FROM matrizcurricular mc WHERE mc.fk_curso = c.pk_curso) AS horas FROM curso c " &
                                       "LEFT JOIN areaformacao a ON a.pk_areaformacao = c.fk_areaformacao WHERE c.pk_curso = @c", "c", idCurso).Rows
                ' The year range is echoed from the arguments as given.
                dt.Rows.Add(RS(r, "curso"), RS(r, "codigo"), RS(r, "portaria"), RS(r, "area"), anoDe, anoAte, RD(r, "horas"))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The absences of a student in a class (P048): Data, Disciplina, Modulo, HoraInicio,
        ''' HoraTermo, Tipo, Recuperada, TotalFaltas (the count by type, "FI: 3; FJ: 1", on every row).
        ''' </summary>
        Public Function ImprimirRegistoFaltasAluno(idMatricula As Integer, idAluno As Integer, idTurma As Integer, ordemNatural As Boolean, porHoraInicioFim As Boolean) As DataTable
            ' No date bounds are passed, so every absence of the enrolment is listed.
            Return RegistoFaltasAluno(idMatricula, Nothing, Nothing)
        End Function

        ''' <summary>
        ''' The method is Friend Shared so that the other service class can reuse it. A null bound
        ''' leaves that side of the range open, and the end date is inclusive.
        ''' </summary>
        Friend Shared Function RegistoFaltasAluno(idMatricula As Integer, dataDe As Date?, dataAte As Date?) As DataTable
            Dim dt = NovaTabela("RegistoFaltas", "Data", "Disciplina", "Modulo", "HoraInicio", "HoraTermo", "Tipo", "Recuperada", "TotalFaltas")
            ' ORDER BY 6 refers to the horainicio column, so absences on the same day are ordered
            ' by their start-time text.
            Dim rows = PQ("SELECT lf.datafalta, x.nomeextenso, mo.codigo, mo.numero, mo.designacao, coalesce(ttf.horainicio, ps.horainicio, '') AS horainicio, coalesce(ttf.horatermo, ps.horafim, '') AS horatermo, " &
                          "upper(coalesce(tf.abreviatura, 'F')) AS tipo, ttf.recuperada " & SqlFaltas &
                          "WHERE m.pk_matricula = @m AND (@de::timestamp IS NULL OR lf.datafalta >= @de) AND (@ate::timestamp IS NULL OR lf.datafalta < @ate::date + 1) ORDER BY lf.datafalta, 6",
                          "m", idMatricula, "de", If(dataDe.HasValue, CObj(dataDe.Value), Nothing), "ate", If(dataAte.HasValue, CObj(dataAte.Value), Nothing))
            ' The summary by type is built once from all rows, with types sorted by key. For
            ' example, three "FI" and one "FJ" give "FI: 3; FJ: 1", which is repeated on every
            ' row.
            Dim total = String.Join("; ", rows.Rows.Cast(Of DataRow)().GroupBy(Function(r) RS(r, "tipo")).OrderBy(Function(g) g.Key).Select(Function(g) g.Key & ": " & g.Count()))
            For Each r As DataRow In rows.Rows
                ' Recuperada shows "Sim" only when the flag is set.
                dt.Rows.Add(Data(RDN(r, "datafalta")), RS(r, "nomeextenso"), NomeModulo(r), RS(r, "horainicio"), RS(r, "horatermo"), RS(r, "tipo"), If(RB(r, "recuperada"), "Sim", ""), total)
            Next
            Return dt
        End Function

    End Class

    Partial Public Class ImpressoesServiceNew

        ''' <summary>The absences of a student in a class between two dates (P048), as ImpressoesService.ImprimirRegistoFaltasAluno.</summary>
        Public Function ImprimirRegistoFaltasAluno_V2(idMatricula As Integer, idAluno As Integer, idTurma As Integer, ordemNatural As Boolean, porHoraInicioFim As Boolean,
                                                      dataDe As Date, dataAte As Date) As DataTable
            ' Both dates are passed as bounds, so only absences in that range are listed.
            Return ImpressoesService.RegistoFaltasAluno(idMatricula, dataDe, dataAte)
        End Function

        ''' <summary>
        ''' Splits the text of the minutes into rows of the table (its first column) that a
        ''' report field can hold: by paragraphs, each row at most 4000 characters (a longer
        ''' paragraph is cut at the last space before the limit).
        ''' </summary>
        Public Sub CheckTamanhoTextoAta(texto As String, tabela As DataTable)
            ' The limit is the number of characters one row of the table may hold.
            Const Limite As Integer = 4000
            If tabela Is Nothing Then Return
            ' A table without columns gets one text column, and rows are always added to the first
            ' column.
            If tabela.Columns.Count = 0 Then tabela.Columns.Add("AssuntosTratadosActa", GetType(String))
            Dim atual As New Text.StringBuilder
            ' Windows line ends are normalised first, so every paragraph splits on LF alone. A
            ' null text becomes a single empty paragraph.
            For Each paragrafo In If(texto, "").Replace(vbCrLf, vbLf).Split(ChrW(10))
                Dim p = paragrafo
                While p.Length > Limite
                    ' The search runs backwards from index 4000, which is valid because p is
                    ' longer than that. The cut lands on the space, which is excluded from the
                    ' row.
                    Dim corte = p.LastIndexOf(" "c, Limite)
                    ' With no space, or a space only at index 0, the paragraph is cut hard at 4000
                    ' characters.
                    If corte <= 0 Then corte = Limite
                    ' Pending text is written first, so the rows keep the original order of the
                    ' paragraphs.
                    If atual.Length > 0 Then tabela.Rows.Add(atual.ToString()) : atual.Clear()
                    tabela.Rows.Add(p.Substring(0, corte))
                    ' The rest starts at the space and is trimmed, so the next row does not begin
                    ' with a blank.
                    p = p.Substring(corte).TrimStart()
                End While
                ' The pending row is flushed when adding the piece plus its LF separator would
                ' pass the limit. For example, paragraphs of 3000 and 1500 characters give 4501 >
                ' 4000, so they end up in two rows.
                If atual.Length + p.Length + 1 > Limite Then tabela.Rows.Add(atual.ToString()) : atual.Clear()
                ' Empty paragraphs still add an LF, so blank lines inside a row are kept.
                If atual.Length > 0 Then atual.Append(vbLf)
                atual.Append(p)
            Next
            If atual.Length > 0 Then tabela.Rows.Add(atual.ToString())
        End Sub

        ''' <summary>The certificate of attendance (P019a): the student's subjects and modules with the grades so far over the course offer of the class.</summary>
        Public Function ImprimirCertificadoFrequencia_P019a(idAluno As Integer, nome As String, processo As Integer, idTurma As Integer, idEscola As Integer, ordemNatural As Boolean,
                                                            anoCurricular123 As Boolean, codigoMISI As String) As DataTable
            ' The table is built entirely by CertificadoProfissional.TabelaCertificado from the
            ' class and student ids with the chosen module order.
            Return CertificadoProfissional.TabelaCertificado(idTurma, idAluno, True, 0, 0, False, ordemNatural)
        End Function

    End Class

End Namespace

Namespace InovarServices.Profissional

    ''' <summary>The yearly absences map of a class (P037).</summary>
    Partial Public Class P037

        ''' <summary>
        ''' The type of the organisation of the class's school year and the start dates of its
        ''' periods (the organisation's main periods, else the three terms of the school year).
        ''' </summary>
        Public Shared Function GetDatas(idTurma As Integer) As Tuple(Of InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao, List(Of Date))
            Dim tipo = InovarServices.Semestres.MomentosAvaliacaoHelper.GetTipoOrganizacao(InovarMais.Core.Shared.AppItem.Profissional, idTurma)
            Dim cfg = InovarServices.Semestres.MomentosAvaliacaoHelper.GetConfigSeUsaSemestres(idTurma, InovarMais.Core.Shared.AppItem.Profissional)
            Dim datas As New List(Of Date)
            ' Configured periods win: the start dates of the non-intercalar periods, without
            ' repeats and sorted.
            If cfg IsNot Nothing AndAlso cfg.Periodos IsNot Nothing AndAlso cfg.Periodos.Count > 0 Then
                datas = cfg.Periodos.Where(Function(p) Not p.Intercalar).Select(Function(p) p.Inicio.Date).Distinct().OrderBy(Function(d) d).ToList()
            Else
                ' The fallback is the three term start dates of the class's school year. LIMIT 1
                ' picks the lowest year key if several rows share the same year.
                Dim p = InovarProfissionalDAL.DAL.DbProfissional.PQ("SELECT a.p1datainicio, a.p2datainicio, a.p3datainicio FROM turma t JOIN anolectivo a ON a.ano = t.anolectivo WHERE t.pk_turma = @t " &
                                                          "ORDER BY a.pk_anolectivo LIMIT 1", "t", idTurma)
                If p.Rows.Count > 0 Then
                    For Each c In {"p1datainicio", "p2datainicio", "p3datainicio"}
                        Dim d = InovarProfissionalDAL.DAL.DbProfissional.RDN(p.Rows(0), c)
                        ' Missing start dates are skipped, so the list may hold fewer than three
                        ' dates or be empty.
                        If d.HasValue Then datas.Add(d.Value.Date)
                    Next
                End If
            End If
            Return Tuple.Create(tipo, datas)
        End Function

        ''' <summary>
        ''' The absences of the students of a class per subject of the list ("id#name"; "0#"
        ''' fillers) and period (up to three): Aluno, then PrimeiroPeriodo_n, SegundoPeriodo_n,
        ''' TerceiroPeriodo_n and Total_n per subject n; absence types of tiposFalta (all when
        ''' empty), between the dates with entreDatas.
        ''' </summary>
        Public Shared Function ImprimirMapaFaltasAnual(disciplinas As List(Of String), idTurma As Integer, tiposFalta As List(Of Integer), ordemNatural As Boolean, entreDatas As Boolean,
                                                       dataInicio As Date, dataFim As Date, datas As Tuple(Of InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao, List(Of Date))) As DataTable
            Return MapaFaltas(disciplinas, idTurma, tiposFalta, entreDatas, dataInicio, dataFim, datas, 3)
        End Function

        ''' <summary>As ImprimirMapaFaltasAnual with four periods (QuartoPeriodo_n) for organisations of more than three.</summary>
        Public Shared Function ImprimirMapaFaltasAnual_V2(disciplinas As List(Of String), idTurma As Integer, tiposFalta As List(Of Integer), ordemNatural As Boolean, entreDatas As Boolean,
                                                          dataInicio As Date, dataFim As Date, datas As Tuple(Of InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao, List(Of Date))) As DataTable
            Return MapaFaltas(disciplinas, idTurma, tiposFalta, entreDatas, dataInicio, dataFim, datas, 4)
        End Function

        Private Shared Function MapaFaltas(disciplinas As List(Of String), idTurma As Integer, tiposFalta As List(Of Integer), entreDatas As Boolean, dataInicio As Date, dataFim As Date,
                                           datas As Tuple(Of InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao, List(Of Date)), nPeriodos As Integer) As DataTable
            ' The period names are limited to nPeriodos and are used both for the column names and
            ' for the slot indexes 0 to nPeriodos-1.
            Dim nomes = {"PrimeiroPeriodo", "SegundoPeriodo", "TerceiroPeriodo", "QuartoPeriodo"}.Take(nPeriodos).ToArray()
            Dim lista = If(disciplinas, New List(Of String))
            Dim dt As New DataTable("MapaFaltasAnual")
            dt.Columns.Add("Aluno", GetType(String))
            ' Each subject gets one column per period plus its total. Two subjects with three
            ' periods give Aluno plus eight columns.
            For n = 1 To lista.Count
                For Each p In nomes : dt.Columns.Add(p & n, GetType(Integer)) : Next
                dt.Columns.Add("Total" & n, GetType(Integer))
            Next
            Dim inicios = If(datas Is Nothing OrElse datas.Item2 Is Nothing, New List(Of Date), datas.Item2.OrderBy(Function(d) d).ToList())
            ' A date belongs to the last start date on or before it, and dates before the first
            ' start fall in period 0. The index is capped at nPeriodos-1, so a fourth start in a
            ' three-period map merges into the third. For example, with starts S1<S2<S3, a date
            ' between S2 and S3 gives 1. An empty list always gives 0.
            Dim periodoDe = Function(d As Date) As Integer
                                Dim idx = 0
                                For ix = 0 To inicios.Count - 1
                                    If d.Date >= inicios(ix) Then idx = ix
                                Next
                                Return Math.Min(idx, nPeriodos - 1)
                            End Function
            Dim faltas As New Dictionary(Of String, Integer)
            ' An empty type list keeps every type. The date filter applies only when @e is set,
            ' and then the end date is inclusive.
            For Each r As DataRow In InovarProfissionalDAL.DAL.DbProfissional.PQ("SELECT m.fk_aluno, x.pk_disciplina, lf.datafalta " & InovarProfissionalDAL.DAL.SqlMapas.SqlFaltas &
                                                                      "WHERE m.fk_turma = @t AND (cardinality(@tp::int[]) = 0 OR ttf.fk_tipofalta = ANY(@tp)) " &
                                                                      "AND (NOT @e OR (lf.datafalta >= @di AND lf.datafalta < @df::date + 1))",
                                                                      "t", idTurma, "tp", InovarProfissionalDAL.DAL.DbProfissional.PArr(tiposFalta), "e", entreDatas, "di", dataInicio, "df", dataFim).Rows
                Dim d = InovarProfissionalDAL.DAL.DbProfissional.RDN(r, "datafalta")
                ' Rows without a date cannot be placed in a period and are skipped.
                If Not d.HasValue Then Continue For
                ' Absences are counted per student, subject and period index, for example
                ' "12_17_1".
                Dim k = InovarProfissionalDAL.DAL.DbProfissional.RI(r, "fk_aluno") & "_" & InovarProfissionalDAL.DAL.DbProfissional.RI(r, "pk_disciplina") & "_" & periodoDe(d.Value)
                faltas(k) = If(faltas.ContainsKey(k), faltas(k), 0) + 1
            Next
            For Each a As DataRow In InovarProfissionalDAL.DAL.PautasProfissional.AlunosPauta(idTurma, False).Rows
                Dim idA = InovarProfissionalDAL.DAL.DbProfissional.RI(a, "fk_aluno")
                Dim row = dt.NewRow()
                ' The Aluno cell combines the order number and the name, as "3 - name".
                row("Aluno") = InovarProfissionalDAL.DAL.DbProfissional.RI(a, "numeroordemturma") & " - " & InovarProfissionalDAL.DAL.DbProfissional.RS(a, "nome")
                For n = 1 To lista.Count
                    ' The subject id is the text before the first "#", so a "0#" filler reads "0".
                    Dim idD = lista(n - 1).Split("#"c)(0)
                    Dim total = 0
                    ' The total is the sum of the period cells written just before it, so it
                    ' always matches them.
                    For p = 0 To nPeriodos - 1
                        Dim k = idA & "_" & idD & "_" & p
                        Dim v = If(faltas.ContainsKey(k), faltas(k), 0)
                        row(nomes(p) & n) = v
                        total += v
                    Next
                    row("Total" & n) = total
                Next
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

    End Class

End Namespace
