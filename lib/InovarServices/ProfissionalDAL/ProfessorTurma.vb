Namespace InovarProfissionalDAL.DAL

    Partial Public Class TurmaService

        ''' <summary>True when the teacher teaches in the class: holds a shift offer of one of its subjects or has summaries in it.</summary>
        Public Function VerificaProfessorEmTurma(idTurma As Integer, idProfessor As Integer) As Boolean
            Return idProfessor <> 0 AndAlso PInt("SELECT count(*) FROM (SELECT po.fk_professor FROM professorofertaturno po JOIN ofertaturno ot ON ot.pk_ofertaturno = po.fk_ofertaturno " &
                                                 "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular WHERE oc.fk_turma = @t AND po.fk_professor = @p " &
                                                 "UNION ALL SELECT ps.fk_professor FROM professorsumario ps WHERE ps.fk_turma = @t AND ps.fk_professor = @p) x", "t", idTurma, "p", idProfessor) > 0
        End Function

    End Class

End Namespace
