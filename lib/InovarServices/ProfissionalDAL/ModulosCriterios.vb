Namespace InovarProfissionalDAL.DALDTOs

    ''' <summary>A module of a subject of a professional course, with its hours in each of the course's three years.</summary>
    Partial Public Class DTOModulosDisciplinaCurso
        Public Property Fk_Disciplina As Integer
        Public Property IDMatrizCurricular As Integer
        Public Property IDModulo As Integer
        Public Property Pk_ModuloCurricular As Integer
        Public Property FK_ModuloCurricular As Integer
        Public Property Codigo As String = ""
        Public Property Numero As Integer
        Public Property Designacao As String = ""
        Public Property Horas1Ano As Double
        Public Property Horas2Ano As Double
        Public Property Horas3Ano As Double
    End Class

End Namespace

Namespace InovarProfissionalDAL.DAL

    Partial Public Class ModuloService

        ''' <summary>
        ''' The modules of the subject (of the curricular matrix line given) distributed to the
        ''' course's classes of the 1st, 2nd and 3rd year given, each with the hours it has in each
        ''' year; by module number with ordemNumero, otherwise in the order of the distribution.
        ''' </summary>
        Public Function DaListaModulosDisciplinaDisponivel(idTurma1 As Integer, idTurma2 As Integer, idTurma3 As Integer, idDisciplina As Integer, idMatrizCurricular As Integer, ordemNumero As Boolean) As List(Of DALDTOs.DTOModulosDisciplinaCurso)
            Dim res As New List(Of DALDTOs.DTOModulosDisciplinaCurso)
            Dim turmas = {idTurma1, idTurma2, idTurma3}
            For k = 0 To 2
                If turmas(k) = 0 OrElse (k > 0 AndAlso turmas.Take(k).Contains(turmas(k))) Then Continue For
                For Each r As DataRow In PQ("SELECT mo.pk_modulocurricular, coalesce(mo.codigo, '') AS codigo, coalesce(mo.numero, 0) AS numero, coalesce(mo.designacao, '') AS designacao, " &
                                            "coalesce(mo.cargahoraria, 0) AS cargahoraria, coalesce(dm.ordem, 0) AS ordem " &
                                            "FROM distribuicaomodulo dm JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular " &
                                            "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = dm.fk_ofertacurricular JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                                            "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular " &
                                            "WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d AND (@mc = 0 OR mc.pk_matrizcurricular = @mc) ORDER BY 6, 3", "t", turmas(k), "d", idDisciplina, "mc", idMatrizCurricular).Rows
                    Dim idM = RI(r, "pk_modulocurricular")
                    Dim dto = res.FirstOrDefault(Function(x) x.Pk_ModuloCurricular = idM)
                    If dto Is Nothing Then
                        dto = New DALDTOs.DTOModulosDisciplinaCurso With {.Fk_Disciplina = idDisciplina, .IDMatrizCurricular = idMatrizCurricular, .IDModulo = idM, .Pk_ModuloCurricular = idM,
                                                                         .FK_ModuloCurricular = idM, .Codigo = RS(r, "codigo"), .Numero = RI(r, "numero"), .Designacao = RS(r, "designacao")}
                        res.Add(dto)
                    End If
                    Dim h = RD(r, "cargahoraria")
                    Select Case k
                        Case 0 : dto.Horas1Ano += h
                        Case 1 : dto.Horas2Ano += h
                        Case 2 : dto.Horas3Ano += h
                    End Select
                Next
            Next
            If ordemNumero Then res = res.OrderBy(Function(x) x.Numero).ThenBy(Function(x) x.Codigo).ToList()
            Return res
        End Function

    End Class

End Namespace

Namespace InovarProfissionalDAL

    ''' <summary>The evaluation criteria of the professional courses, as the criteria reports group them.</summary>
    Partial Public Class CriteriosServices

        ''' <summary>A subject as the criteria reports show it: its name, key and option group.</summary>
        Partial Public Class rDisciplina
            Public Property designacao As String = ""
            Public Property idDisciplina As Integer
            Public Property idGrupo As Integer
        End Class

    End Class

End Namespace
