Namespace InovarProfissionalDAL.DAL

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The hours of the FCT (on-the-job training) lessons of a class between two dates, per teacher
        ''' (P006b): IDProfessor, Professor, NIF (only when asked), Disciplina, Tempos, Horas.
        ''' </summary>
        Public Function ImprimirMapa006b(idTurma As Integer, dataInicio As Date, dataFim As Date, minutosTempo As Double, imprimirNIF As Boolean) As DataTable
            Dim dt = NovaTabela("HorasLeccionadasFCT", "IDProfessor:Int32", "Professor", "NIF", "Disciplina", "Tempos:Int32", "Horas:Double")
            For Each r As DataRow In PQ("SELECT ps.fk_professor, coalesce(p.nome, '') AS professor, " & If(imprimirNIF, "coalesce(p.nif::text, '')", "''") & " AS nif, x.nomeextenso, " &
                                       "sum(coalesce(ps.numerotempos, 1)) AS tempos, sum(" & SqlHorasSumario & ") AS horas " & SqlSumarios &
                                       "WHERE ps.fk_turma = @t AND ps.datasumario >= @di AND ps.datasumario < @df::date + 1 AND coalesce(x.nomeextenso, '') ILIKE '%FCT%' " &
                                       "GROUP BY ps.fk_professor, p.nome, 3, x.nomeextenso, x.ordem ORDER BY 2, x.ordem",
                                       "t", idTurma, "di", dataInicio, "df", dataFim, "hif", False, "min", minutosTempo).Rows
                dt.Rows.Add(RI(r, "fk_professor"), RS(r, "professor"), RS(r, "nif"), RS(r, "nomeextenso"), RI(r, "tempos"), Math.Round(RD(r, "horas"), 2))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The hours taught by each teacher in the classes of a course (its three curricular years)
        ''' between two dates (P006c): IDProfessor, Professor, NIF (only when asked), Turma, Disciplina,
        ''' Tempos, Horas, CodigoMISI (the school's code). The lesson times are counted with each
        ''' class's minutes, or by the start and end of the lessons when asked.
        ''' </summary>
        Public Function ImprimirMapa006c(idsTurmas As List(Of Integer), dataInicio As Date, dataFim As Date, imprimirNIF As Boolean, porHoraInicioFim As Boolean, codigoMISI As String) As DataTable
            Dim dt = NovaTabela("HorasLeccionadasDocentes", "IDProfessor:Int32", "Professor", "NIF", "Turma", "Disciplina", "Tempos:Int32", "Horas:Double", "CodigoMISI")
            For Each idTurma In If(idsTurmas, New List(Of Integer)).Where(Function(t) t > 0).Distinct()
                For Each r As DataRow In PQ("SELECT ps.fk_professor, coalesce(p.nome, '') AS professor, " & If(imprimirNIF, "coalesce(p.nif::text, '')", "''") & " AS nif, " &
                                           "coalesce(t.designacao, '') AS turma, x.nomeextenso, sum(coalesce(ps.numerotempos, 1)) AS tempos, sum(" & SqlHorasSumario & ") AS horas " & SqlSumarios &
                                           "LEFT JOIN turma t ON t.pk_turma = ps.fk_turma " &
                                           "WHERE ps.fk_turma = @t AND ps.datasumario >= @di AND ps.datasumario < @df::date + 1 " &
                                           "GROUP BY ps.fk_professor, p.nome, 3, t.designacao, x.nomeextenso, x.ordem ORDER BY 2, x.ordem",
                                           "t", idTurma, "di", dataInicio, "df", dataFim, "hif", porHoraInicioFim, "min", MinutosTurma(idTurma)).Rows
                    dt.Rows.Add(RI(r, "fk_professor"), RS(r, "professor"), RS(r, "nif"), RS(r, "turma"), RS(r, "nomeextenso"), RI(r, "tempos"), Math.Round(RD(r, "horas"), 2), If(codigoMISI, ""))
                Next
            Next
            Return dt
        End Function

    End Class

End Namespace
