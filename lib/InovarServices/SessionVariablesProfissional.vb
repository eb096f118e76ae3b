Namespace InovarServices

    ''' <summary>The roles of a teacher in the professional courses of a school year, read from the classes.</summary>
    Public Class SessionVariablesProfissional

        ''' <summary>Whether the teacher directs some class of the school in the school year.</summary>
        Public Shared Function VerificaProfessorDirectorTurma(anoLectivo As Integer, idProfessor As Integer, idEscola As Integer) As Boolean
            Return InovarProfissionalDAL.DAL.DbProfissional.PInt("SELECT count(*) FROM turma WHERE anolectivo = @a AND fk_professordirectorturma = @p AND (fk_escola = @e OR fk_escola IS NULL)",
                                                      "a", anoLectivo, "p", idProfessor, "e", idEscola) > 0
        End Function

        ''' <summary>Whether the teacher directs the course of some class of the school in the school year.</summary>
        Public Shared Function VerificaProfessorDiretorCurso(anoLectivo As Integer, idProfessor As Integer, idEscola As Integer) As Boolean
            Return InovarProfissionalDAL.DAL.DbProfissional.PInt("SELECT count(*) FROM turma WHERE anolectivo = @a AND fk_professordirectorcurso = @p AND (fk_escola = @e OR fk_escola IS NULL)",
                                                      "a", anoLectivo, "p", idProfessor, "e", idEscola) > 0
        End Function

    End Class

End Namespace
