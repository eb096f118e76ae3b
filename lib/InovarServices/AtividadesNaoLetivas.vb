Imports InovarMais.Core.Shared

Namespace InovarServices.AtividadesNaoLetivas

    ''' <summary>The non-teaching activities (actividadenaolectiva) that a student took part in, with his absences in them.</summary>
    Public Class AtividadesNaoLetivas

        ''' <summary>An activity of the student in a period: its name, the absences by type and each absence.</summary>
        Public Class AtividadeAluno
            Public Property nomeAtividade As String = ""
            Public Property numFD As Integer
            Public Property numFI As Integer
            Public Property numFJ As Integer
            Public Property numFM As Integer
            Public Property lFaltas As New List(Of FaltaAtividade)
        End Class

        ''' <summary>An absence in a session of an activity: the session's date and the absence type (FD, FI, FJ, FM).</summary>
        Public Class FaltaAtividade
            Public Property Data As Date
            Public Property Tipo As String = ""
        End Class

        ''' <summary>
        ''' The activities whose sessions (sumarioactividadenaolectiva) between the dates the student's
        ''' enrolment (or, without one, the student) has absences in (alunofaltaactividadenaolectiva),
        ''' for the class given (any when 0), by activity name; app names the program's area (unused
        ''' by the professional courses' database, which holds only its own activities).
        ''' </summary>
        Public Function GetAtividadesDoAlunoComFaltas(idAluno As Integer, anoLectivo As Integer, app As AppItem, idTurma As Integer, idMatricula As Integer,
                                                     dataDe As Date, dataAte As Date) As List(Of AtividadeAluno)
            Dim dt = InovarProfissionalDAL.DAL.DbProfissional.PQ(
                "SELECT coalesce(a.descricao, '') AS atividade, s.data, upper(coalesce(f.tipo, '')) AS tipo FROM alunofaltaactividadenaolectiva f " &
                "JOIN sumarioactividadenaolectiva s ON s.pk_sumarioactividadenaolectiva = f.fk_sumarioactividadenaolectiva " &
                "LEFT JOIN actividadenaolectiva a ON a.pk_actividadenaolectiva = s.fk_actividadenaolectiva " &
                "WHERE (f.fk_matricula = @m OR (@m = 0 AND f.fk_aluno = @a)) AND (@t = 0 OR s.fk_turma = @t) AND s.data >= @de AND s.data < @ate " &
                "AND (@y = 0 OR EXTRACT(YEAR FROM s.data - interval '8 months') = @y) ORDER BY 1, s.data",
                "m", idMatricula, "a", idAluno, "t", idTurma, "de", dataDe.Date, "ate", dataAte.Date.AddDays(1), "y", anoLectivo)
            Dim res As New List(Of AtividadeAluno)
            For Each g In dt.Rows.Cast(Of DataRow)().GroupBy(Function(r) CStr(r("atividade")))
                Dim item As New AtividadeAluno With {.nomeAtividade = g.Key}
                For Each r In g
                    Dim tipo = CStr(r("tipo"))
                    item.lFaltas.Add(New FaltaAtividade With {.Data = CDate(r("data")), .Tipo = tipo})
                    Select Case tipo
                        Case "FD" : item.numFD += 1
                        Case "FI" : item.numFI += 1
                        Case "FJ" : item.numFJ += 1
                        Case "FM" : item.numFM += 1
                    End Select
                Next
                res.Add(item)
            Next
            Return res
        End Function

    End Class

End Namespace

Namespace InovarProfissionalDAL.DAL

    ''' <summary>A professional-course student as a document shows him: key, name and process number.</summary>
    Public Class Entidade
        Public Property PK_Alunos As Integer
        Public Property Nome As String = ""
        Public Property Processo As Integer

        ''' <summary>Loads the student's name and process number (table identaluno).</summary>
        Public Sub LoadAluno(idAluno As Integer)
            PK_Alunos = idAluno
            Dim dt = PQ("SELECT coalesce(nome, '') AS nome, coalesce(numeroprocesso, 0) AS processo FROM identaluno WHERE pk_identaluno = @a", "a", idAluno)
            If dt.Rows.Count = 0 Then Return
            Nome = RS(dt.Rows(0), "nome")
            Processo = RI(dt.Rows(0), "processo")
        End Sub
    End Class

End Namespace
