Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>A subject of a school year (grade) for the exam and test calls (EB134).</summary>
    Partial Public Class DTOEB134Helper
        Public Property PK_Disciplina As Integer
        Public Property Disciplina As String = ""
        Public Property PK_Ano As Integer
        ''' <summary>The year's short name ("10").</summary>
        Public Property Ano As String = ""
    End Class

    ''' <summary>A subject of the curricular matrix of a course in a school year (grade).</summary>
    Partial Public Class DTODisciplinasDoAnoDoCurriculo
        Public Property PK_MatrizCurricular As Integer
        Public Property PK_Disciplina As Integer
        Public Property NomeDisciplina As String = ""
        Public Property FK_Ano As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property GrupoOpcaoDisciplinar As String = ""
        Public Property FK_TipoDisciplina As Integer
        Public Property OrdemDisciplina As Integer
        Public Property MostrarNaPauta As Boolean = True
    End Class

    ''' <summary>A school year (grade) of the teaching levels.</summary>
    Partial Public Class DTOAnoNivelEnsino
        Public Property PK_NomeAnoEscolar As Integer
        Public Property Nome As String = ""
        Public Property FK_NivelEnsino As Integer
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class CurriculosServiceNovoLayout

        ''' <summary>
        ''' The school years (grades) of the teaching levels given (nomeanoescolar.fk_nivelensino or
        ''' nivelensinoano), by key; in the Azores (acores) too the years only the Azorean
        ''' curricula have (nomeanoescolar.acores), which are left out elsewhere.
        ''' </summary>
        Public Function DaListaAnosNivelEnsino(acores As Boolean, niveis As IEnumerable(Of NivelEnsino)) As List(Of DTOAnoNivelEnsino)
            Dim ids = Db.Arr(If(niveis, New NivelEnsino() {}).Select(Function(n) CInt(n)))
            Return Db.Q("SELECT DISTINCT a.pk_nomeanoescolar, coalesce(nullif(a.nomeextensoparaturma, ''), a.designacao, '') AS nome, coalesce(a.fk_nivelensino, 0) AS fk_nivelensino " &
                        "FROM nomeanoescolar a WHERE (a.fk_nivelensino = ANY(@n) OR EXISTS (SELECT 1 FROM nivelensinoano na WHERE na.fk_ano = a.pk_nomeanoescolar AND na.fk_nivelensino = ANY(@n))) " &
                        "AND (@ac OR NOT coalesce(a.acores, false)) ORDER BY a.pk_nomeanoescolar", "n", ids, "ac", acores) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOAnoNivelEnsino With {.PK_NomeAnoEscolar = Db.I(r, "pk_nomeanoescolar"), .Nome = Db.Str(r, "nome"), .FK_NivelEnsino = Db.I(r, "fk_nivelensino")}).ToList()
        End Function

    End Class

    Partial Public Class CurriculosService

        Private Const SqlDisciplinasAno As String =
            "SELECT DISTINCT d.pk_disciplina, coalesce(d.nomeextenso, '') AS disciplina, t.fk_ano, coalesce(nullif(a.nomeabreviadoparaturma, ''), a.designacao, '') AS ano " &
            "FROM turma t JOIN ofertacurricular oc ON oc.fk_turma = t.pk_turma JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
            "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano "

        Private Shared Function ToEB134(r As DataRow) As DTOEB134Helper
            Return New DTOEB134Helper With {.PK_Disciplina = Db.I(r, "pk_disciplina"), .Disciplina = Db.Str(r, "disciplina"), .PK_Ano = Db.I(r, "fk_ano"),
                                            .Ano = New String(Db.Str(r, "ano").Where(AddressOf Char.IsDigit).ToArray())}
        End Function

        ''' <summary>The subjects offered to the classes of a school year (grade) in a school year.</summary>
        Public Function DaListaDisciplinasDoAno(pkAno As Integer, anoLectivo As Integer) As List(Of DTOEB134Helper)
            Return Db.Q(SqlDisciplinasAno & "WHERE t.fk_ano = @n AND t.anolectivo = @l ORDER BY 2", "n", pkAno, "l", anoLectivo).Rows.Cast(Of DataRow)().Select(AddressOf ToEB134).ToList()
        End Function

        ''' <summary>The subjects offered to the classes of the 11th and 12th grades (secondary years named 11 and 12) in a school year.</summary>
        Public Function DaListaDisciplinas11e12Ano(anoLectivo As Integer) As List(Of DTOEB134Helper)
            Return Db.Q(SqlDisciplinasAno & "WHERE t.anolectivo = @l AND regexp_replace(coalesce(a.nomeabreviadoparaturma, a.designacao, ''), '[^0-9]', '', 'g') IN ('11', '12') ORDER BY 3, 2",
                        "l", anoLectivo).Rows.Cast(Of DataRow)().Select(AddressOf ToEB134).ToList()
        End Function

        ''' <summary>
        ''' The subjects of a course's curricular matrix (matrizcurricular.fk_curso), each with the
        ''' school year (grade) of the course's classes of the school year that offer it (0 when
        ''' none); soMostradas keeps those printed on the grade sheets; comEnsinoArticulado keeps
        ''' the articulated teaching's.
        ''' </summary>
        Public Shared Function DaListaDisciplinasPorAnoDoCurriculo(pkCurso As Integer, anoLectivo As Integer, soMostradas As Boolean, comEnsinoArticulado As Boolean) As List(Of DTODisciplinasDoAnoDoCurriculo)
            Return Db.Q("SELECT DISTINCT mc.pk_matrizcurricular, d.pk_disciplina, coalesce(d.nomeextenso, '') AS nome, coalesce(t.fk_ano, 0) AS fk_ano, coalesce(mc.fk_grupoopcaodisciplinar, 0) AS fk_grupo, " &
                        "coalesce(g.designacao, '') AS grupo, coalesce(d.fk_tipodisciplina, 0) AS fk_tipo, coalesce(mc.ordem, 0) AS ordem, coalesce(bool_or(coalesce(oc.mostranaimpressao, true)), true) AS mostrar " &
                        "FROM matrizcurricular mc JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina LEFT JOIN grupoopcaodisciplinar g ON g.pk_grupoopcaodisciplinar = mc.fk_grupoopcaodisciplinar " &
                        "LEFT JOIN ofertacurricular oc ON oc.fk_matrizcurricular = mc.pk_matrizcurricular LEFT JOIN turma t ON t.pk_turma = oc.fk_turma AND t.anolectivo = @l " &
                        "WHERE mc.fk_curso = @c AND (@ea OR NOT coalesce(mc.ensinoarticulado, false)) " &
                        "GROUP BY mc.pk_matrizcurricular, d.pk_disciplina, d.nomeextenso, t.fk_ano, mc.fk_grupoopcaodisciplinar, g.designacao, d.fk_tipodisciplina, mc.ordem " &
                        "HAVING (NOT @s OR coalesce(bool_or(coalesce(oc.mostranaimpressao, true)), true)) ORDER BY 4, 8, 3", "c", pkCurso, "l", anoLectivo, "s", soMostradas, "ea", comEnsinoArticulado) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTODisciplinasDoAnoDoCurriculo With {
                    .PK_MatrizCurricular = Db.I(r, "pk_matrizcurricular"), .PK_Disciplina = Db.I(r, "pk_disciplina"), .NomeDisciplina = Db.Str(r, "nome"),
                    .FK_Ano = Db.I(r, "fk_ano"), .FK_GrupoOpcaoDisciplinar = Db.I(r, "fk_grupo"), .GrupoOpcaoDisciplinar = Db.Str(r, "grupo"),
                    .FK_TipoDisciplina = Db.I(r, "fk_tipo"), .OrdemDisciplina = Db.I(r, "ordem"), .MostrarNaPauta = Db.B(r, "mostrar")}).ToList()
        End Function

    End Class

End Namespace
