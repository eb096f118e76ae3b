Namespace InovarServices

    Partial Public Class FaltaSumarios

        ''' <summary>One lesson of the timetable on one date: its texts and flags (its keys are in the other part of this class).</summary>
        Partial Public Class DTOFaltasSumarios
            Public Property DataSumario As Date
            Public Property HoraInicio As String = ""
            Public Property HoraTermo As String = ""
            Public Property IdDisciplina As Integer
            Public Property Disciplina As String = ""
            Public Property IdProfessor As Integer
            Public Property ProfessorOriginal As String = ""
            Public Property Ano As String = ""
            Public Property Turma As String = ""
            Public Property Tempo As String = ""
            Public Property SumarioFeito As Boolean
            Public Property ProfessorNaoFaltou As Boolean
            Public Property ComHoras As Boolean

            ''' <summary>Completes the texts printed: the time (the lesson's hours when it has no name), the subject and the teacher.</summary>
            Public Sub Valida()
                If Tempo = "" Then Tempo = If(HoraTermo <> "", HoraInicio & " - " & HoraTermo, HoraInicio)
                If Disciplina = "" Then Disciplina = "(sem disciplina)"
                If ProfessorOriginal = "" Then ProfessorOriginal = "(sem professor)"
            End Sub

            ''' <summary>As Valida, for the day's sheet of a class (EB097).</summary>
            Public Sub ValidaParaEB097()
                Valida()
            End Sub

            ''' <summary>As Valida, for the teacher's sheet (EB098), where the time always shows both ends.</summary>
            Public Sub ValidaParaEB098()
                If HoraTermo <> "" Then
                    Tempo = HoraInicio & " - " & HoraTermo
                ElseIf Tempo = "" Then
                    Tempo = HoraInicio
                End If
                If Disciplina = "" Then Disciplina = "(sem disciplina)"
            End Sub
        End Class

        ''' <summary>
        ''' The lessons of a class's timetable between two dates (EB096, EB097), with whether
        ''' each was summarised and whether its teacher was present; apenasComFalta keeps the
        ''' lessons with the teacher absent, apenasSemSumario those without summary.
        ''' </summary>
        Public Function FaltasProfessoresSumariosEntreDatasPorTurmaEB034(dataInicio As Date, dataTermo As Date, pkTurma As Integer, apenasComFalta As Boolean, numPautaTurmaProcesso As Boolean,
                                                                         horaInicioHoraTermo As Boolean, apenasSemSumario As Boolean, incluiNaoLetivas As Boolean) As List(Of DTOFaltasSumarios)
            Return FaltasProfessoresSumariosEntreDatasPorTurma(dataInicio, dataTermo, pkTurma, 0, apenasComFalta, numPautaTurmaProcesso, horaInicioHoraTermo, apenasSemSumario)
        End Function

        ''' <summary>As FaltasProfessoresSumariosEntreDatasPorTurmaEB034, for one teacher (0 all) in the class (0 all his classes) (EB098).</summary>
        Public Function FaltasProfessoresSumariosEntreDatasPorTurma(dataInicio As Date, dataTermo As Date, pkTurma As Integer, pkProfessor As Integer, apenasComFalta As Boolean,
                                                                    numPautaTurmaProcesso As Boolean, horaInicioHoraTermo As Boolean, apenasSemSumario As Boolean) As List(Of DTOFaltasSumarios)
            Dim h = Db.Q(SqlHorario & "WHERE h.fk_disciplina IS NOT NULL AND h.fk_turma IS NOT NULL AND (@t = 0 OR h.fk_turma = @t) AND (@p = 0 OR h.fk_professor = @p) ORDER BY h.horainicio",
                         "t", pkTurma, "p", pkProfessor)
            Return ListaHorario(h, dataInicio, dataTermo, Date.MinValue, horaInicioHoraTermo) _
                .Where(Function(x) (Not apenasComFalta OrElse Not x.ProfessorNaoFaltou) AndAlso (Not apenasSemSumario OrElse Not x.SumarioFeito)).ToList()
        End Function

    End Class

    ''' <summary>The teachers' recruitment groups (grupos disciplinares).</summary>
    Partial Public Class GrupoDisciplinarService

        ''' <summary>A recruitment group.</summary>
        Partial Public Class DTOGrupoDisciplinar
            Public Property id As Integer
            Public Property Codigo As String = ""
            Public Property Designacao As String = ""
        End Class

        ''' <summary>The groups a teacher belongs to.</summary>
        Public Shared Function GetListaGruposDocente(idProfessor As Integer) As List(Of DTOGrupoDisciplinar)
            Return Db.Q("SELECT g.pk_grupodisciplinar, coalesce(g.codigo, '') AS codigo, coalesce(g.designacao, '') AS designacao FROM professorgrupodisciplinar pg " &
                        "JOIN grupodisciplinar g ON g.pk_grupodisciplinar = pg.fk_grupodisciplinar WHERE pg.fk_professor = @p ORDER BY 2", "p", idProfessor) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOGrupoDisciplinar With {.id = Db.I(r, "pk_grupodisciplinar"), .Codigo = Db.Str(r, "codigo"), .Designacao = Db.Str(r, "designacao")}).ToList()
        End Function

        ''' <summary>The teachers of the groups given.</summary>
        Public Shared Function GetDocentesPorGrupos(idsGrupos As List(Of Integer)) As List(Of Integer)
            Return Db.Ints("SELECT DISTINCT fk_professor FROM professorgrupodisciplinar WHERE fk_grupodisciplinar = ANY(@g) ORDER BY 1", "g", Db.Arr(idsGrupos))
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class CurriculosServiceNovoLayout

        ''' <summary>For each class given: its course's key, name, internal code and decree (empty when the class has no course).</summary>
        Public Function DaDadosCursosPelasTurmas(pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, Object())
            Dim dc As New Dictionary(Of Integer, Object())
            For Each r As DataRow In Db.Q("SELECT t.pk_turma, coalesce(c.pk_curso, 0) AS pk_curso, coalesce(c.nome, '') AS nome, coalesce(c.codigo_interno, 0) AS codigo, coalesce(c.decretolei, '') AS decreto " &
                                          "FROM turma t LEFT JOIN curso c ON c.pk_curso = t.fk_curso WHERE t.pk_turma = ANY(@t)", "t", Db.Arr(pksTurma)).Rows
                dc(Db.I(r, "pk_turma")) = New Object() {Db.I(r, "pk_curso"), Db.Str(r, "nome"), Db.I(r, "codigo"), Db.Str(r, "decreto")}
            Next
            Return dc
        End Function

    End Class

    Partial Public Class ImpressoesService
        Implements IDisposable

        ''' <summary>The service keeps no resources: nothing to release.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Partial Public Class TurmaServiceNovoLayout
        Implements IDisposable

        ''' <summary>The service keeps no resources: nothing to release.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
