Namespace InovarProfissionalDAL.DAL

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The absences of the given enrolments per subject (P036): NumOrdem, Processo, NomeAluno, Disciplina, Faltas (lesson
        ''' periods missed and not recovered), Recuperadas (missed and recovered, counted only with comRecuperacaoFaltas), Total.
        ''' With disciplinasCurso the subjects of the whole course (the three classes of the course offer) are listed, otherwise
        ''' those of the class; every subject of the student is listed, also with no absences.
        ''' </summary>
        Public Function ImprimirMapa036(idTurma As Integer, matriculas As List(Of Integer), disciplinasCurso As Boolean, comRecuperacaoFaltas As Boolean) As DataTable
            Dim dt = NovaTabela("MapaFaltasAluno", "NumOrdem:Int32", "Processo:Int32", "NomeAluno", "Disciplina", "Faltas:Int32", "Recuperadas:Int32", "Total:Int32")
            Dim turmas As New List(Of Integer) From {idTurma}
            If disciplinasCurso Then turmas.AddRange(New TurmaService().DaLista3TurmasCurso(idTurma, 0).Where(Function(t) t <> 0 AndAlso t <> idTurma))
            For Each r As DataRow In PQ("SELECT a.numeroordemturma, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, x.nomeextenso, " &
                                       "count(f.pk_tempotipofalta) FILTER (WHERE NOT f.recuperada) AS faltas, count(f.pk_tempotipofalta) FILTER (WHERE f.recuperada) AS recuperadas " &
                                       "FROM matricula a LEFT JOIN identaluno i ON i.pk_identaluno = a.fk_aluno " &
                                       "JOIN (" & SqlDisciplinasOferta & "WHERE oc.fk_turma = ANY(@t)) x ON true " &
                                       "LEFT JOIN (SELECT ttf.pk_tempotipofalta, ttf.recuperada, m.fk_aluno, ot.fk_ofertacurricular FROM tempotipofalta ttf " &
                                       "  JOIN linhamatriculafalta lf ON lf.pk_linhamatriculafalta = ttf.fk_linhamatriculafalta JOIN linhamatricula lm ON lm.pk_linhamatricula = lf.fk_linhamatricula " &
                                       "  JOIN matricula m ON m.pk_matricula = lm.fk_matricula JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno) f " &
                                       "  ON f.fk_aluno = a.fk_aluno AND f.fk_ofertacurricular = x.pk_ofertacurricular " &
                                       "WHERE a.pk_matricula = ANY(@m) " &
                                       "GROUP BY a.pk_matricula, a.numeroordemturma, i.numeroprocesso, i.nome, x.pk_ofertacurricular, x.nomeextenso, x.ano, x.ordem " &
                                       "ORDER BY a.numeroordemturma, i.nome, a.pk_matricula, x.ano, x.ordem, x.nomeextenso",
                                       "t", PArr(turmas), "m", PArr(matriculas)).Rows
                Dim faltas = RI(r, "faltas"), recuperadas = If(comRecuperacaoFaltas, RI(r, "recuperadas"), 0)
                dt.Rows.Add(RI(r, "numeroordemturma"), RI(r, "processo"), RS(r, "nome"), RS(r, "nomeextenso"), faltas, recuperadas, faltas + recuperadas)
            Next
            Return dt
        End Function

    End Class

End Namespace
