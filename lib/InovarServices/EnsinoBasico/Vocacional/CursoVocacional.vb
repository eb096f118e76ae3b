Namespace InovarServices.EnsinoBasico.Vocacional

    ''' <summary>The hours of a module in one year of the course (table distribuicaomodulomatriz).</summary>
    Partial Public Class DTODistribuicaoModulo
        Public Property Ano As Integer
        Public Property CargaHoraria As Double
    End Class

    Partial Public Class DTOModuloVocacional
        ''' <summary>The module's hours in each year of the course, first year first.</summary>
        Public Property Distribuicao As New List(Of DTODistribuicaoModulo)
    End Class

    ''' <summary>A subject of a course's curricular matrix with its hours in each year.</summary>
    Partial Public Class DTODisciplinaComCargaHoraria
        Public Property PK_MatrizCurricular As Integer
        Public Property PK_Disciplina As Integer
        Public Property NomeDisciplina As String = ""
        Public Property CargaHoraria1Ano As Double
        Public Property CargaHoraria2Ano As Double
        Public Property CargaHoraria3Ano As Double

        ''' <summary>The hours of all the years.</summary>
        Public Function CargaHorariaTotal() As Double
            Return CargaHoraria1Ano + CargaHoraria2Ano + CargaHoraria3Ano
        End Function
    End Class

    Partial Public Class CursoService

        Private Const SqlModulo As String = "SELECT mm.pk_modulomatrizcurricular, coalesce(mm.numero, 0) AS numero, coalesce(mm.cod, '') AS cod, coalesce(mm.designacao, '') AS designacao FROM modulomatrizcurricular mm "

        Private Shared Function ToModulo(r As DataRow) As DTOModuloVocacional
            Return New DTOModuloVocacional With {.Pk_MatrizModuloVocacional = Db.I(r, "pk_modulomatrizcurricular"), .Numero = Db.I(r, "numero"), .Cod = Db.Str(r, "cod"), .Descricao = Db.Str(r, "designacao")}
        End Function

        Private Shared Sub PreencheDistribuicao(modulos As List(Of DTOModuloVocacional))
            If modulos.Count = 0 Then Return
            Dim dist = Db.Q("SELECT fk_modulomatrizcurricular, coalesce(ano, 0) AS ano, coalesce(cargahoraria, 0)::float8 AS carga FROM distribuicaomodulomatriz " &
                            "WHERE fk_modulomatrizcurricular = ANY(@m) ORDER BY ano", "m", Db.Arr(modulos.Select(Function(m) m.Pk_MatrizModuloVocacional))).Rows.Cast(Of DataRow)() _
                .ToLookup(Function(r) Db.I(r, "fk_modulomatrizcurricular"))
            For Each m In modulos
                m.Distribuicao = dist(m.Pk_MatrizModuloVocacional).Select(Function(r) New DTODistribuicaoModulo With {.Ano = Db.I(r, "ano"), .CargaHoraria = CDbl(r("carga"))}).ToList()
            Next
        End Sub

        ''' <summary>The subjects of a course's curricular matrix (matrizcurricular.fk_curso), each with its hours in the 1st, 2nd and 3rd year (the sum of its modules' distribution).</summary>
        Public Function ListarDisciplinasECarga(pkCurso As Integer) As List(Of DTODisciplinaComCargaHoraria)
            Return Db.Q("SELECT mc.pk_matrizcurricular, mc.fk_disciplina, coalesce(d.nomeextenso, '') AS nome, " &
                        "coalesce(sum(dm.cargahoraria) FILTER (WHERE dm.ano = 1), 0)::float8 AS c1, coalesce(sum(dm.cargahoraria) FILTER (WHERE dm.ano = 2), 0)::float8 AS c2, " &
                        "coalesce(sum(dm.cargahoraria) FILTER (WHERE dm.ano = 3), 0)::float8 AS c3 " &
                        "FROM matrizcurricular mc JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina LEFT JOIN modulomatrizcurricular mm ON mm.fk_matrizcurricular = mc.pk_matrizcurricular " &
                        "LEFT JOIN distribuicaomodulomatriz dm ON dm.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular WHERE mc.fk_curso = @c " &
                        "GROUP BY mc.pk_matrizcurricular, mc.fk_disciplina, d.nomeextenso, mc.ordem ORDER BY mc.ordem, d.nomeextenso", "c", pkCurso) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTODisciplinaComCargaHoraria With {
                    .PK_MatrizCurricular = Db.I(r, "pk_matrizcurricular"),
                    .PK_Disciplina = Db.I(r, "fk_disciplina"),
                    .NomeDisciplina = Db.Str(r, "nome"),
                    .CargaHoraria1Ano = CDbl(r("c1")),
                    .CargaHoraria2Ano = CDbl(r("c2")),
                    .CargaHoraria3Ano = CDbl(r("c3"))}).ToList()
        End Function

        ''' <summary>The modules of a line of the curricular matrix, by number, each with its hours per year.</summary>
        Public Function ListarModulosDaMatriz(pkMatrizCurricular As Integer) As List(Of DTOModuloVocacional)
            Dim l = Db.Q(SqlModulo & "WHERE mm.fk_matrizcurricular = @m ORDER BY mm.numero, mm.pk_modulomatrizcurricular", "m", pkMatrizCurricular).Rows.Cast(Of DataRow)().Select(AddressOf ToModulo).ToList()
            PreencheDistribuicao(l)
            Return l
        End Function

        ''' <summary>A module of a vocational matrix; an empty one when there is none.</summary>
        Public Function ListarModulo(pkModulo As Integer) As DTOModuloVocacional
            Dim l = Db.Q(SqlModulo & "WHERE mm.pk_modulomatrizcurricular = @m", "m", pkModulo).Rows.Cast(Of DataRow)().Select(AddressOf ToModulo).ToList()
            PreencheDistribuicao(l)
            Return If(l.FirstOrDefault(), New DTOModuloVocacional)
        End Function

        ''' <summary>The modules of a subject offered to the class (of the option group, when not 0) that belong to the class's year.</summary>
        Public Function ListarModulosDaMatrizDoMesmoAno(pkDisciplina As Integer, pkTurma As Integer, pkGrupoOpcaoDisciplinar As Integer) As List(Of DTOModuloVocacional)
            Return ListarModulosDaMatriz(pkDisciplina, pkTurma, pkGrupoOpcaoDisciplinar, False)
        End Function

    End Class

End Namespace
