Namespace InovarServices

    Partial Public Class ECTService

        ''' <summary>The name of the pupil of an enrolment in the work-context training (matriculaalunocefect).</summary>
        Public Function Get_NomeAlunoFromPKMatriculaECT(pkMatriculaAlunoCEFECT As Integer) As String
            Dim o = Db.S("SELECT coalesce(i.nome, '') FROM matriculaalunocefect e JOIN identaluno i ON i.pk_identaluno = e.fk_aluno WHERE e.pk_matriculaalunocefect = @e",
                         "e", pkMatriculaAlunoCEFECT)
            Return If(o Is Nothing OrElse IsDBNull(o), "", CStr(o))
        End Function

    End Class

End Namespace

Namespace InovarProfissionalDAL.DAL

    ''' <summary>The companies where the CEF pupils do their work-context training.</summary>
    Partial Public Class EmpresaService

        ''' <summary>The company of an enrolment in the work-context training.</summary>
        Public Function DaNomeEmpresaPelaMatriculaAlunoCEFECT(pkMatriculaAlunoCEFECT As Integer) As String
            Dim o = InovarServices.Db.S("SELECT coalesce(p.designacaosocial, '') FROM matriculaalunocefect e JOIN empresa p ON p.pk_empresa = e.fk_empresa WHERE e.pk_matriculaalunocefect = @e",
                         "e", pkMatriculaAlunoCEFECT)
            Return If(o Is Nothing OrElse IsDBNull(o), "", CStr(o))
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    ''' <summary>The printouts of the education and training courses (CEF).</summary>
    Partial Public Class ImpressaoCEFService

        ''' <summary>
        ''' The summaries of a pupil's work-context training (CEF009): one row per day recorded, with
        ''' the enrolment in the training (FK_MatriculaAlunoCEFECT), the date, the hours and the summary.
        ''' </summary>
        Public Function GetMapaCEF009(idAluno As Integer) As DataTable
            Dim dt = Db.Q("SELECT s.fk_matriculaalunocefect AS ""FK_MatriculaAlunoCEFECT"", s.data::date AS ""Data"", coalesce(s.horas, 0) AS ""Horas"", " &
                          "coalesce(s.sumario, '') AS ""Sumario"" FROM sumarioalunocefect s JOIN matriculaalunocefect e ON e.pk_matriculaalunocefect = s.fk_matriculaalunocefect " &
                          "WHERE e.fk_aluno = @a ORDER BY s.fk_matriculaalunocefect, s.data", "a", idAluno)
            dt.TableName = "CEF009"
            Return dt
        End Function

        ''' <summary>
        ''' The summaries written by a teacher in a class (CEF010): one row per lesson, with the date,
        ''' the subject, the lesson number and the summary.
        ''' </summary>
        Public Function GetMapaCEF010(pkTurma As Integer, pkProfessor As Integer) As DataTable
            Dim dt = Db.Q("SELECT s.data AS ""Data"", coalesce(d.nomeextenso, d.nome, '') AS ""Disciplina"", coalesce(s.numero, 0) AS ""Numero"", " &
                          "coalesce(s.horainicio, '') AS ""HoraInicio"", coalesce(s.horatermo, '') AS ""HoraTermo"", coalesce(s.sumario, '') AS ""Sumario"" " &
                          "FROM sumarioturma s LEFT JOIN disciplina d ON d.pk_disciplina = s.fk_disciplina WHERE s.fk_turma = @t AND s.fk_professor = @p " &
                          "ORDER BY s.data, s.horainicio", "t", pkTurma, "p", pkProfessor)
            dt.TableName = "CEF010"
            Return dt
        End Function

    End Class

End Namespace
