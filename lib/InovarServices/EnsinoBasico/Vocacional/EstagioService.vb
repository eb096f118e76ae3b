Namespace InovarServices.EnsinoBasico.Vocacional

    ''' <summary>The internships (work-context training, matriculaalunocefect) of the pupils.</summary>
    Partial Public Class EstagioService

        ''' <summary>An internship of an enrolment: its key and the company's name.</summary>
        <Serializable>
        Public Class MatriculaEstagio
            Public Property Id As Integer
            Public Property Empresa As String = ""
        End Class

        ''' <summary>The internships of an enrolment, with the company where each takes place, oldest first.</summary>
        Public Function GetMatriculaEstagio(fkMatricula As Integer) As List(Of MatriculaEstagio)
            Dim dt = Db.Q("SELECT e.pk_matriculaalunocefect, coalesce(p.designacaosocial, '') AS empresa FROM matriculaalunocefect e " &
                          "LEFT JOIN empresa p ON p.pk_empresa = e.fk_empresa WHERE e.fk_matricula = @m ORDER BY e.datainicio, e.pk_matriculaalunocefect", "m", fkMatricula)
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) New MatriculaEstagio With {.Id = Db.I(r, "pk_matriculaalunocefect"), .Empresa = Db.Str(r, "empresa")}).ToList()
        End Function

    End Class

End Namespace
