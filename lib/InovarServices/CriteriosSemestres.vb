Imports InovarMais.Core.Shared
Imports InovarDal.IdentOrmModel

Namespace InovarServices.Semestres.Criterios

    ''' <summary>
    ''' The evaluation criteria (criteriosavalv2) of a course, year, organisation and application, as
    ''' the semester reports read them: one entry per curricular year, subject, option group, module and
    ''' period; in it the domains (dominio), each weighing the sum of its instruments' weights (peso,
    ''' percent of the whole), and in each domain its instruments (subdominio) with their dates and their
    ''' weights per period (criteriosavalv2peso, percent of the domain).
    ''' </summary>
    Public NotInheritable Class Service

        ''' <summary>
        ''' The private constructor keeps the class from being instantiated, since every member is
        ''' shared.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>The criteria of the course given (all its curricular years and subjects). An organisation below 0 means any.</summary>
        Public Shared Function [Get](idCurso As Integer, anoLetivo As Integer, idOrganizacao As Integer, aplicacao As AppItem) As List(Of CriteriosSemestre.AnosCriteriosAvaliacaoSemestres)
            ' The course key is passed twice: as idCurso, which fills IDCurriculo only for a row
            ' whose fk_curso reads 0, and as the @curso value of the filter.
            Return Carrega("c.fk_curso = @curso", idCurso, anoLetivo, idOrganizacao, aplicacao, "curso", idCurso)
        End Function

        ''' <summary>The criteria of the class's course and curricular year (those of every year too).</summary>
        Public Shared Function GetByTurma(idTurma As Integer, anoLetivo As Integer, idOrganizacao As Integer, aplicacao As AppItem) As List(Of CriteriosSemestre.AnosCriteriosAvaliacaoSemestres)
            ' Both subqueries read the same @t. Rows with no curricular year (ano 0) are kept
            ' along with those of the class's fk_ano, so a class whose fk_ano is 10 gets the rows
            ' of ano 0 and ano 10. idCurso is 0 here, so IDCurriculo comes from each row's
            ' fk_curso.
            Return Carrega("c.fk_curso = (SELECT t.fk_curso FROM turma t WHERE t.pk_turma = @t) AND coalesce(c.ano, 0) IN (0, coalesce((SELECT t.fk_ano FROM turma t WHERE t.pk_turma = @t), 0))",
                           0, anoLetivo, idOrganizacao, aplicacao, "t", idTurma)
        End Function

        ''' <summary>
        ''' The criteria of one subject (and option group, and module when not 0) of the class's course
        ''' and curricular year. The kind of subject does not split the criteria.
        ''' </summary>
        Public Shared Function GetCriteriosDaTurmaDisciplina(idTurma As Integer, idDisciplina As Integer, idTipoDisciplina As Integer, idGrupoOpcaoDisciplinar As Integer, anoLetivo As Integer,
                                                             idOrganizacao As Integer, Optional idModulo As Integer = 0, Optional aplicacao As AppItem = AppItem.EnsinoBasico) As List(Of CriteriosSemestre.AnosCriteriosAvaliacaoSemestres)
            ' Filters in memory after loading all the class's criteria. An option group of 0 on
            ' either side matches any group, so idGrupoOpcaoDisciplinar 5 keeps the entries of
            ' group 0 and group 5. idTipoDisciplina takes no part in the filter.
            Return GetByTurma(idTurma, anoLetivo, idOrganizacao, aplicacao).Where(Function(x) x.IDDisciplina = idDisciplina AndAlso
                                                                                        (idGrupoOpcaoDisciplinar = 0 OrElse x.IDGrupoOpcaoDisciplinar = 0 OrElse x.IDGrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar) AndAlso
                                                                                        (idModulo = 0 OrElse x.IDModulo = idModulo)).ToList()
        End Function

        Private Shared Function Carrega(filtro As String, idCurso As Integer, anoLetivo As Integer, idOrganizacao As Integer, aplicacao As AppItem, ParamArray nv() As Object) As List(Of CriteriosSemestre.AnosCriteriosAvaliacaoSemestres)
            ' The caller's name/value pairs come first, and the shared ano, org and app pairs are
            ' appended after them, so the filter text may use any of these names.
            Dim args As New List(Of Object)(nv)
            args.AddRange(New Object() {"ano", anoLetivo, "org", idOrganizacao, "app", CInt(aplicacao)})
            ' @ano 0 takes every school year, and @org below 0 takes any organisation, while 0
            ' matches rows with no organisation. The ORDER BY sets the order of the entries, of
            ' the domains (by ordem, then key) and of the instruments, because GroupBy keeps the
            ' order in which keys first appear.
            Dim linhas = Db.Q("SELECT c.pk_criteriosavalv2, coalesce(c.fk_curso, 0) AS fk_curso, coalesce(c.ano, 0) AS ano, coalesce(c.fk_disciplina, 0) AS fk_disciplina, " &
                              "coalesce(c.fk_grupoopcaodisciplinar, 0) AS fk_grupo, coalesce(c.fk_periodoletivo, 0) AS fk_periodo, coalesce(c.fk_modulo, 0) AS fk_modulo, " &
                              "coalesce(c.fk_dominio, 0) AS fk_dominio, coalesce(d.designacao, '') AS dominio, coalesce(s.designacao, '') AS instrumento, coalesce(c.peso, 0) AS peso, " &
                              "c.datainicio, c.datafim FROM criteriosavalv2 c LEFT JOIN dominio d ON d.pk_dominio = c.fk_dominio LEFT JOIN subdominio s ON s.pk_subdominio = c.fk_subdominio " &
                              "WHERE " & filtro & " AND (@ano = 0 OR c.anoletivo = @ano) AND (@org < 0 OR coalesce(c.fk_organizacao, 0) = @org) AND c.aplicacao = @app " &
                              "ORDER BY c.ano, c.fk_disciplina, c.fk_modulo, c.fk_periodoletivo, coalesce(d.ordem, 0), c.fk_dominio, c.pk_criteriosavalv2", args.ToArray()).Rows.Cast(Of DataRow)().ToList()
            ' Holds the period weights of each criterion, keyed by pk_criteriosavalv2.
            Dim pesos As New Dictionary(Of Integer, List(Of CriteriosSemestre.PesoPeriodo))
            ' When no criteria matched, the weight query is skipped and the result is an empty
            ' list.
            If linhas.Count > 0 Then
                ' A single query fetches the weights of every loaded criterion, in ascending
                ' period within each criterion.
                For Each r As DataRow In Db.Q("SELECT fk_criteriosavalv2, periodo, coalesce(peso, 0) AS peso FROM criteriosavalv2peso WHERE fk_criteriosavalv2 = ANY(@ids) ORDER BY periodo",
                                              "ids", Db.Arr(linhas.Select(Function(l) Db.I(l, "pk_criteriosavalv2")))).Rows
                    Dim k = Db.I(r, "fk_criteriosavalv2")
                    ' The first weight of a criterion creates its list.
                    If Not pesos.ContainsKey(k) Then pesos(k) = New List(Of CriteriosSemestre.PesoPeriodo)
                    pesos(k).Add(New CriteriosSemestre.PesoPeriodo With {.Periodo = Db.I(r, "periodo"), .Peso = CDec(r("peso"))})
                Next
            End If
            Dim resultado As New List(Of CriteriosSemestre.AnosCriteriosAvaliacaoSemestres)
            ' Each distinct combination of course, year, subject, group, module and period becomes
            ' one entry, so one subject with criteria in periods 1 and 2 yields two entries.
            For Each g In linhas.GroupBy(Function(r) New With {Key .Curso = Db.I(r, "fk_curso"), Key .Ano = Db.I(r, "ano"), Key .Disciplina = Db.I(r, "fk_disciplina"),
                                                               Key .Grupo = Db.I(r, "fk_grupo"), Key .Modulo = Db.I(r, "fk_modulo"), Key .Periodo = Db.I(r, "fk_periodo")})
                ' The subject key goes into all three subject fields and into the DisciplinaModulo
                ' pair.
                Dim a As New CriteriosSemestre.AnosCriteriosAvaliacaoSemestres With {
                    .Ano = g.Key.Ano, .Disciplina = g.Key.Disciplina, .IDDisciplina = g.Key.Disciplina, .IDDisciplinaAno = g.Key.Disciplina,
                    .IDCurriculo = If(g.Key.Curso <> 0, g.Key.Curso, idCurso), .IDGrupoOpcaoDisciplinar = g.Key.Grupo, .IDModulo = g.Key.Modulo, .IDPeriodoLetivo = g.Key.Periodo,
                    .DisciplinaModulo = New CriteriosSemestre.DisciplinaModuloCriterios With {.IdDisciplina = g.Key.Disciplina, .IdModulo = g.Key.Modulo}}
                For Each gd In g.GroupBy(Function(r) Db.I(r, "fk_dominio"))
                    ' All rows of the group share fk_dominio, so the first row gives the name. The
                    ' weight is the sum of the rows' peso: instruments of 20 and 30 give the
                    ' domain 50.
                    Dim d As New CriteriosSemestre.DominiosCriteriosAvaliacaoSemestres With {.Dominio = Db.Str(gd.First(), "dominio"), .Peso = gd.Sum(Function(r) CDec(r("peso")))}
                    For Each r In gd
                        Dim i As New CriteriosSemestre.InstrumentosCriteriosSemestre With {
                            .Instrumento = Db.Str(r, "instrumento"),
                            .DataInico = If(IsDBNull(r("datainicio")), CType(Nothing, Date?), CDate(r("datainicio"))),
                            .DataFim = If(IsDBNull(r("datafim")), CType(Nothing, Date?), CDate(r("datafim")))}
                        Dim lp As List(Of CriteriosSemestre.PesoPeriodo) = Nothing
                        ' An instrument whose criterion has no rows in criteriosavalv2peso keeps
                        ' its Pesos as they were.
                        If pesos.TryGetValue(Db.I(r, "pk_criteriosavalv2"), lp) Then i.Pesos.AddRange(lp)
                        d.Instrumentos.Add(i)
                    Next
                    a.Dominios.Add(d)
                Next
                resultado.Add(a)
            Next
            Return resultado
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class DTOCurso
        ''' <summary>Whether the course is of secondary education (its teaching level).</summary>
        Public ReadOnly Property Secundario As Boolean
            Get
                ' A course whose level key differs from the value of NivelEnsino.Secundario gives
                ' False.
                Return FK_NivelEnsino = CInt(NivelEnsino.Secundario)
            End Get
        End Property
    End Class

End Namespace
