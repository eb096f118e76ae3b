Imports InovarProfissionalDAL.DAL

Namespace InovarServices.Profissional

    Partial Public Class RelatoriosHelper

        ''' <summary>
        ''' The printed name of a class: its curricular year and name from the database, or, when the
        ''' class is unknown there, the year and name the session shows.
        ''' </summary>
        Public Shared Function GetNomeTurma(idTurma As Integer, nomeTurmaSessao As String, nomeAnoSessao As String, anoCurricular123 As Boolean) As String
            Dim nome = New TurmaService().DaNomeDaTurma(idTurma, anoCurricular123)
            If nome <> "" Then Return nome
            Return (If(nomeAnoSessao, "") & " " & If(nomeTurmaSessao, "")).Trim()
        End Function

        ''' <summary>The name of the class director of a class.</summary>
        Public Shared Function GetNomeDiretorTurma(idTurma As Integer) As String
            Return New TurmaWebService().DaNomeDirectorTurmaTurma(idTurma, False)
        End Function

    End Class

    ''' <summary>Enrolments of the professional courses.</summary>
    Partial Public Class UtilsMatriculaService

        ''' <summary>The latest annotation (averbamento) of an enrolment: (sigla, text); empty texts when none.</summary>
        Public Function Get_Sigla_TextoAverbamentoAluno(idMatricula As Integer) As Tuple(Of String, String)
            Dim dt = PQ("SELECT coalesce(sigla, '') AS sigla, coalesce(texto, '') AS texto FROM averbamento WHERE fk_matricula = @m ORDER BY data DESC NULLS LAST, pk_averbamento DESC LIMIT 1", "m", idMatricula)
            If dt.Rows.Count = 0 Then Return Tuple.Create("", "")
            Return Tuple.Create(RS(dt.Rows(0), "sigla"), RS(dt.Rows(0), "texto"))
        End Function

        ''' <summary>The student's classes in the school year: "IDTurma#Turma#Curso (Ano)#Portaria".</summary>
        Public Function DaListaIDTurmaCursoAluno(idAluno As Integer, anoLectivo As Integer) As List(Of String)
            Return New AlunoService().DaListaIDTurmaCursoAluno(idAluno, anoLectivo)
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_.Profissional

    ''' <summary>The course and curricular year of a class, with their names.</summary>
    Public Class DTODadosAnosNomeEscolarTurma
        Public Property IdTurma As Integer
        Public Property IdCurso As Integer
        Public Property IdAno As Integer
        Public Property NomeCurso As String = ""
        Public Property NomeAno As String = ""
        Public Property NomeTurma As String = ""
    End Class

    Partial Public Class ProfisionalService

        ''' <summary>
        ''' The course and curricular year (grade key) of a class; with a student instead of a class
        ''' (idTurma 0), of the student's latest class; anoCurricular123 names the year "1.º Ano" to "3.º Ano".
        ''' </summary>
        Public Shared Function GetDadosAnosNomeEscolarTurma(idTurma As Integer, Optional idAluno As Integer = 0, Optional anoCurricular123 As Boolean = True) As DTODadosAnosNomeEscolarTurma
            If idTurma = 0 AndAlso idAluno > 0 Then idTurma = PInt("SELECT fk_turma FROM matricula WHERE fk_aluno = @a ORDER BY pk_matricula DESC LIMIT 1", "a", idAluno)
            Dim dt = PQ("SELECT t.pk_turma, t.fk_curso, t.fk_ano, coalesce(t.designacao, '') AS turma, coalesce(c.designacao, '') AS curso, coalesce(a.descricao, '') AS ano, a.ordem " &
                        "FROM turma t LEFT JOIN curso c ON c.pk_curso = t.fk_curso LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano WHERE t.pk_turma = @t", "t", idTurma)
            If dt.Rows.Count = 0 Then Return New DTODadosAnosNomeEscolarTurma With {.IdTurma = idTurma}
            Dim r = dt.Rows(0)
            Return New DTODadosAnosNomeEscolarTurma With {.IdTurma = idTurma, .IdCurso = RI(r, "fk_curso"), .IdAno = RI(r, "fk_ano"), .NomeCurso = RS(r, "curso"), .NomeTurma = RS(r, "turma"),
                .NomeAno = If(anoCurricular123 AndAlso RI(r, "ordem") > 0, RI(r, "ordem") & ".º Ano", RS(r, "ano"))}
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class UtilService

        ''' <summary>A value rounded to the decimal places given, halves away from zero.</summary>
        Public Shared Function Arredonda(valor As Double, casas As Integer) As Double
            Return Math.Round(valor, casas, MidpointRounding.AwayFromZero)
        End Function

    End Class

End Namespace
