Namespace InovarServices.EnsinoBasico.Vocacional

    Partial Public Class MatriculaService

        ''' <summary>An enrolment of a pupil in a class of a course.</summary>
        Partial Public Class MatriculaAluno
            Public Property fkMatricula As Integer
            Public Property fkAluno As Integer
            Public Property fkTurma As Integer
            Public Property fkAno As Integer
            Public Property fkSituacao As Integer
            Public Property AnoLectivo As Integer
            ''' <summary>The enrolment's date (else the start of its school year).</summary>
            Public Property UltimaDataMatricula As Date
        End Class

        ''' <summary>The enrolments of a pupil in the classes of a course, latest first.</summary>
        Public Function ListarMatriculasDoAluno(pkAluno As Integer, pkCurso As Integer) As List(Of MatriculaAluno)
            Return Db.Q("SELECT m.pk_matricula, m.fk_aluno, m.fk_turma, coalesce(m.fk_anonaturma, t.fk_ano, 0) AS fk_ano, coalesce(m.fk_situacaodamatricula, 0) AS situacao, " &
                        "coalesce(t.anolectivo, 0) AS anolectivo, coalesce(m.datamatricula, make_date(greatest(coalesce(t.anolectivo, 1900), 1), 9, 1)) AS data " &
                        "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = @a AND t.fk_curso = @c ORDER BY 7 DESC, m.pk_matricula DESC", "a", pkAluno, "c", pkCurso) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New MatriculaAluno With {
                    .fkMatricula = Db.I(r, "pk_matricula"),
                    .fkAluno = Db.I(r, "fk_aluno"),
                    .fkTurma = Db.I(r, "fk_turma"),
                    .fkAno = Db.I(r, "fk_ano"),
                    .fkSituacao = Db.I(r, "situacao"),
                    .AnoLectivo = Db.I(r, "anolectivo"),
                    .UltimaDataMatricula = Db.D(r, "data")}).ToList()
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class MatriculaService

        ''' <summary>The grade and project of the final aptitude test (PAF) of an enrolment.</summary>
        Partial Public Class DTONotaProjectoPAF
            Public Property FK_Matricula As Integer
            Public Property Nota As Integer
            Public Property Projecto As String = ""
        End Class

        ''' <summary>The PAF of an enrolment (table pafmatricula); grade 0 and no project when none is recorded.</summary>
        Public Function ListarNotaEProjectoPAF(pkMatricula As Integer) As DTONotaProjectoPAF
            Dim d As New DTONotaProjectoPAF With {.FK_Matricula = pkMatricula}
            Dim dt = Db.Q("SELECT coalesce(nota, 0) AS nota, coalesce(projecto, '') AS projecto FROM pafmatricula WHERE fk_matricula = @m ORDER BY pk_pafmatricula DESC LIMIT 1", "m", pkMatricula)
            If dt.Rows.Count = 0 Then Return d
            d.Nota = Db.I(dt.Rows(0), "nota")
            d.Projecto = Db.Str(dt.Rows(0), "projecto")
            Return d
        End Function

        ''' <summary>The PAF of a pupil in a (secondary vocational) course: that of his latest enrolment in the course's classes that has one.</summary>
        Public Function ListarNotaEProjectoPAFVoc(pkAluno As Integer, pkCurso As Integer) As DTONotaProjectoPAF
            Dim pkM = Db.Int("SELECT p.fk_matricula FROM pafmatricula p JOIN matricula m ON m.pk_matricula = p.fk_matricula JOIN turma t ON t.pk_turma = m.fk_turma " &
                             "WHERE m.fk_aluno = @a AND t.fk_curso = @c ORDER BY t.anolectivo DESC, p.pk_pafmatricula DESC LIMIT 1", "a", pkAluno, "c", pkCurso)
            Return ListarNotaEProjectoPAF(pkM)
        End Function

        ''' <summary>True when the enrolment's result is a pass (matricula.transitaextenso "Transitou", "Aprovado", "Concluiu"...) or its situation is Concluída.</summary>
        Public Function VerificaAlunoTransitouPelaMatricula(pkMatricula As Integer) As Boolean
            Return Db.Int("SELECT count(*) FROM matricula WHERE pk_matricula = @m AND (coalesce(fk_situacaodamatricula, 0) = 4 OR coalesce(transitaextenso, '') ILIKE 'transit%' " &
                          "OR coalesce(transitaextenso, '') ILIKE 'aprovad%' OR coalesce(transitaextenso, '') ILIKE 'conclu%')", "m", pkMatricula) > 0
        End Function

        ''' <summary>True when the pupil has an enrolment of the teaching level given that concluded (situation Concluída, or a pass recorded).</summary>
        Public Function VerificarSeAlunoTerminouCiclo(pkAluno As Integer, pkNivelEnsino As Integer) As Boolean
            Return Db.Int("SELECT count(*) FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) " &
                          "LEFT JOIN curso c ON c.pk_curso = t.fk_curso WHERE m.fk_aluno = @a AND coalesce(c.fk_nivelensino, t.fk_nivelensino, n.fk_nivelensino) = @n " &
                          "AND (coalesce(m.fk_situacaodamatricula, 0) = 4 OR coalesce(m.transitaextenso, '') ILIKE 'conclu%' OR coalesce(m.transitaextenso, '') ILIKE 'aprovad%')",
                          "a", pkAluno, "n", pkNivelEnsino) > 0
        End Function

    End Class

End Namespace
