Namespace InovarDal.DataAcessFactorys

    Partial Public NotInheritable Class DepartamentosFactory

        ''' <summary>Whether the teacher given coordinates the subject group of the code given (grupodisciplinar.fk_professorcoordenador).</summary>
        Public Shared Function ProfessorCoordenadorDeGrupo(idProfessor As Integer, grupo As String) As Boolean
            Return CInt(DalSql.S(DalSql.Ident, "SELECT count(*)::int FROM grupodisciplinar WHERE codigo = @g AND fk_professorcoordenador = @p", "g", If(grupo, ""), "p", idProfessor)) > 0
        End Function

    End Class

End Namespace
