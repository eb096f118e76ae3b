Namespace InovarServices.EnsinoBasico.Vocacional

    Partial Public Class EstagioService

        ''' <summary>The hours of work-context training (ECT) summed over the daily summaries of the internships of an enrolment.</summary>
        Public Shared Function GetTotalHorasECT(pkMatricula As Integer) As Double
            Dim o = Db.S("SELECT coalesce(sum(s.horas), 0) FROM sumarioalunocefect s JOIN matriculaalunocefect e ON e.pk_matriculaalunocefect = s.fk_matriculaalunocefect " &
                         "WHERE e.fk_matricula = @m", "m", pkMatricula)
            Return If(o Is Nothing OrElse IsDBNull(o), 0, CDbl(o))
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    Partial Public Class DTOCursoTurma
        ''' <summary>The key of the course (0 when the class has none).</summary>
        Public Shared Widening Operator CType(c As DTOCursoTurma) As Integer
            Return If(c Is Nothing, 0, c.PK_Curso)
        End Operator
    End Class

End Namespace
