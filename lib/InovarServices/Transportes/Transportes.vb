Namespace InovarServices.Transportes

    ''' <summary>A school bus (table autocarroescolar).</summary>
    Partial Public Class AutocarroEscolar
        ''' <summary>
        ''' Id holds pk_autocarroescolar. Codigo and Designacao start as "" and DaAutocarrosUsados
        ''' fills them from coalesced columns, so instances built there never hold Nothing.
        ''' </summary>
        Public Property Id As Integer
        Public Property Codigo As String = ""
        Public Property Designacao As String = ""
    End Class

    ''' <summary>The school transport of the enrolments: bus and stop of each weekday and the times (table matriculatransporte).</summary>
    Partial Public Class MatriculaTransporteService

        ''' <summary>The transport of an enrolment as printed.</summary>
        Partial Public Class MatriculaTransporteToPrint
            ''' <summary>
            ''' One instance is made per matriculatransporte row. IdMatricula is the pk_matricula of
            ''' the enrolment that row is joined to.
            ''' </summary>
            Public Property IdMatricula As Integer
            ''' <summary>
            ''' The pupil's process number cast to text; it is "0" when the pupil has none, because
            ''' the query coalesces to 0 before the cast.
            ''' </summary>
            Public Property Processo As String = ""
            Public Property NomeAluno As String = ""
            ''' <summary>
            ''' The grade's short class name, or its designation when the short name is empty, then
            ''' a space and the class designation, all trimmed. For example, "5º" and "A" give "5º
            ''' A", and a class with no grade row gives just "A".
            ''' </summary>
            Public Property TurmaToShow As String = ""
            ''' <summary>
            ''' The morning timetable and the two afternoon ones come from horariomanha,
            ''' horariotarde1 and horariotarde2, and are "" when null.
            ''' </summary>
            Public Property HorarioManha As String = ""
            Public Property HorarioTarde_1 As String = ""
            Public Property HorarioTarde_2 As String = ""
            ''' <summary>
            ''' Bus codes by weekday, Segunda (column suffix 2) through Sexta (suffix 6). A day with
            ''' no bus holds "", because the query coalesces the left-joined code.
            ''' </summary>
            Public Property CodigoAutocarroEscolarSegunda As String = ""
            Public Property CodigoAutocarroEscolarTerca As String = ""
            Public Property CodigoAutocarroEscolarQuarta As String = ""
            Public Property CodigoAutocarroEscolarQuinta As String = ""
            Public Property CodigoAutocarroEscolarSexta As String = ""
            ''' <summary>
            ''' Stop codes by weekday, in the same day order and with the same "" rule as the bus
            ''' codes.
            ''' </summary>
            Public Property CodigoParagemAutocarroSegunda As String = ""
            Public Property CodigoParagemAutocarroTerca As String = ""
            Public Property CodigoParagemAutocarroQuarta As String = ""
            Public Property CodigoParagemAutocarroQuinta As String = ""
            Public Property CodigoParagemAutocarroSexta As String = ""
            ''' <summary>
            ''' Stop names (designacao) by weekday, paired with the stop code of the same day.
            ''' </summary>
            Public Property ParagemAutocarroSegunda As String = ""
            Public Property ParagemAutocarroTerca As String = ""
            Public Property ParagemAutocarroQuarta As String = ""
            Public Property ParagemAutocarroQuinta As String = ""
            Public Property ParagemAutocarroSexta As String = ""
            ''' <summary>The names of the buses of the week, by code.</summary>
            Public Property NomesAutocarros As New Dictionary(Of String, String)

            ''' <summary>
            ''' Builds a new array on each call, in fixed order Monday to Friday, so it always
            ''' reflects the current property values.
            ''' </summary>
            Private Function Autocarros() As String()
                Return {CodigoAutocarroEscolarSegunda, CodigoAutocarroEscolarTerca, CodigoAutocarroEscolarQuarta, CodigoAutocarroEscolarQuinta, CodigoAutocarroEscolarSexta}
            End Function

            ''' <summary>
            ''' Same construction as Autocarros, over the stop codes.
            ''' </summary>
            Private Function Paragens() As String()
                Return {CodigoParagemAutocarroSegunda, CodigoParagemAutocarroTerca, CodigoParagemAutocarroQuarta, CodigoParagemAutocarroQuinta, CodigoParagemAutocarroSexta}
            End Function

            ''' <summary>True when the pupil takes the bus on some weekday.</summary>
            Public Function ContainsAutoCarro(codigo As String) As Boolean
                ' Exact, case-sensitive match against the five codes. Days without a bus hold "",
                ' so ContainsAutoCarro("") is True whenever at least one day has no bus.
                Return Autocarros().Contains(codigo)
            End Function

            ''' <summary>True when the pupil uses the stop on some weekday.</summary>
            Public Function ContainsParagem(codigo As String) As Boolean
                ' Same exact match over the stop codes; ContainsParagem("") is True whenever some
                ' day has no stop.
                Return Paragens().Contains(codigo)
            End Function

            ''' <summary>True when the pupil has no stop on any weekday.</summary>
            Public Function AllStopsEmpty() As Boolean
                ' Nothing and "" both count as empty. A row built by DaMatriculaTransportes with
                ' no stop set on any day gives True.
                Return Paragens().All(Function(p) String.IsNullOrEmpty(p))
            End Function

            ''' <summary>The name of one of the pupil's buses; "" when unknown.</summary>
            Public Function GetNameByCode(codigo As String) As String
                ' Looks only at this pupil's own buses, held in NomesAutocarros. A null code, or a
                ' code the pupil does not use, gives "".
                Return If(codigo IsNot Nothing AndAlso NomesAutocarros.ContainsKey(codigo), NomesAutocarros(codigo), "")
            End Function
        End Class

        ''' <summary>The transport of the enrolments of the classes of a school year, by class and pupil.</summary>
        Public Function DaMatriculaTransportes(anoLectivo As Integer) As List(Of MatriculaTransporteToPrint)
            ' The suffixes 2 to 6 (Monday to Friday) name the fk_autocarroN and fk_paragemN
            ' columns, the table aliases and the result aliases. The mapping below depends on this
            ' order.
            Dim dias = {"2", "3", "4", "5", "6"}
            ' Builds four coalesced columns per day, for example for "2": a2.codigo AS auto2,
            ' a2.designacao AS nomeauto2, p2.codigo AS par2, p2.designacao AS nomepar2. That makes
            ' 20 columns in all.
            Dim colunas = String.Join(", ", dias.Select(Function(d) "coalesce(a" & d & ".codigo, '') AS auto" & d & ", coalesce(a" & d & ".designacao, '') AS nomeauto" & d &
                                                                    ", coalesce(p" & d & ".codigo, '') AS par" & d & ", coalesce(p" & d & ".designacao, '') AS nomepar" & d))
            ' One LEFT JOIN pair per day. A day with no bus or stop keeps the row and yields ""
            ' through coalesce, instead of dropping the enrolment.
            Dim juncoes = String.Join(" ", dias.Select(Function(d) "LEFT JOIN autocarroescolar a" & d & " ON a" & d & ".pk_autocarroescolar = mt.fk_autocarro" & d &
                                                                   " LEFT JOIN paragemautocarro p" & d & " ON p" & d & ".pk_paragemautocarro = mt.fk_paragem" & d))
            ' Covers enrolments that have a matriculatransporte row in a class of school year @a.
            ' Inner joins require the pupil and the class to exist, while the grade join is left,
            ' so classes without a grade still appear. Rows are ordered by grade, class, order
            ' number in the class, then name.
            Return Db.Q("SELECT m.pk_matricula, coalesce(al.numeroprocesso, 0)::varchar AS processo, coalesce(al.nome, '') AS nome, " &
                        "trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS turma, coalesce(mt.horariomanha, '') AS manha, " &
                        "coalesce(mt.horariotarde1, '') AS tarde1, coalesce(mt.horariotarde2, '') AS tarde2, " & colunas & " " &
                        "FROM matriculatransporte mt JOIN matricula m ON m.pk_matricula = mt.fk_matricula JOIN identaluno al ON al.pk_identaluno = m.fk_aluno " &
                        "JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano " & juncoes & " " &
                        "WHERE t.anolectivo = @a ORDER BY t.fk_ano, t.designacao, m.numeroordemturma, al.nome", "a", anoLectivo) _
                .Rows.Cast(Of DataRow)().Select(Function(r)
                                                     ' Copies the aliases onto the day properties: suffix
                                                     ' 2 goes to Segunda, and so on through 6 to Sexta.
                                                     Dim m As New MatriculaTransporteToPrint With {
                                                         .IdMatricula = Db.I(r, "pk_matricula"), .Processo = Db.Str(r, "processo"), .NomeAluno = Db.Str(r, "nome"),
                                                         .TurmaToShow = Db.Str(r, "turma"), .HorarioManha = Db.Str(r, "manha"), .HorarioTarde_1 = Db.Str(r, "tarde1"), .HorarioTarde_2 = Db.Str(r, "tarde2"),
                                                         .CodigoAutocarroEscolarSegunda = Db.Str(r, "auto2"), .CodigoAutocarroEscolarTerca = Db.Str(r, "auto3"), .CodigoAutocarroEscolarQuarta = Db.Str(r, "auto4"),
                                                         .CodigoAutocarroEscolarQuinta = Db.Str(r, "auto5"), .CodigoAutocarroEscolarSexta = Db.Str(r, "auto6"),
                                                         .CodigoParagemAutocarroSegunda = Db.Str(r, "par2"), .CodigoParagemAutocarroTerca = Db.Str(r, "par3"), .CodigoParagemAutocarroQuarta = Db.Str(r, "par4"),
                                                         .CodigoParagemAutocarroQuinta = Db.Str(r, "par5"), .CodigoParagemAutocarroSexta = Db.Str(r, "par6"),
                                                         .ParagemAutocarroSegunda = Db.Str(r, "nomepar2"), .ParagemAutocarroTerca = Db.Str(r, "nomepar3"), .ParagemAutocarroQuarta = Db.Str(r, "nomepar4"),
                                                         .ParagemAutocarroQuinta = Db.Str(r, "nomepar5"), .ParagemAutocarroSexta = Db.Str(r, "nomepar6")}
                                                     ' Fills NomesAutocarros from the same row and skips
                                                     ' days without a bus (""). A bus used on several
                                                     ' days writes the same key again, with the later day
                                                     ' winning.
                                                     For Each dd In dias
                                                         If Db.Str(r, "auto" & dd) <> "" Then m.NomesAutocarros(Db.Str(r, "auto" & dd)) = Db.Str(r, "nomeauto" & dd)
                                                     Next
                                                     Return m
                                                 End Function).ToList()
        End Function

        ''' <summary>The buses the enrolments of a school year use, by code.</summary>
        Public Function DaAutocarrosUsados(anoLectivo As Integer) As List(Of AutocarroEscolar)
            ' DISTINCT lists each bus once that any of the five weekday columns of an enrolment in
            ' the year refers to, however many pupils or days use it. Rows are ordered by code
            ' (column 2), and buses no enrolment uses are left out.
            Return Db.Q("SELECT DISTINCT a.pk_autocarroescolar, coalesce(a.codigo, '') AS codigo, coalesce(a.designacao, '') AS designacao FROM autocarroescolar a " &
                        "JOIN matriculatransporte mt ON a.pk_autocarroescolar IN (mt.fk_autocarro2, mt.fk_autocarro3, mt.fk_autocarro4, mt.fk_autocarro5, mt.fk_autocarro6) " &
                        "JOIN matricula m ON m.pk_matricula = mt.fk_matricula JOIN turma t ON t.pk_turma = m.fk_turma WHERE t.anolectivo = @a ORDER BY 2", "a", anoLectivo) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New AutocarroEscolar With {.Id = Db.I(r, "pk_autocarroescolar"), .Codigo = Db.Str(r, "codigo"), .Designacao = Db.Str(r, "designacao")}).ToList()
        End Function

    End Class

End Namespace
