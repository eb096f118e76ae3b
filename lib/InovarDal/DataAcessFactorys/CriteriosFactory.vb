' Evaluation criteria (version 2) of the courses: criteria, their sub-domains and weights.
Imports InovarDal.IdentOrmModel

Namespace InovarDal.DataAcessFactorys

    Public NotInheritable Class CriteriosFactory

        Private Sub New()
        End Sub

        ''' <summary>True when the course has criteria for the year and organisation in the application.</summary>
        Public Shared Function ExistCriteriosNoCurso(idCurso As Integer, anoLetivo As Integer, idOrganizacao As Integer, aplicacao As Integer) As Boolean
            ' COALESCE maps a criterion with no organisation to 0, so passing idOrganizacao 0
            ' finds exactly those criteria. EXISTS always yields one boolean row, and comparing it
            ' with True turns DalSql.S's Object into a Boolean.
            Return DalSql.S(DalSql.Ident, "SELECT EXISTS (SELECT 1 FROM criteriosavalv2 WHERE fk_curso = @curso AND anoletivo = @ano " &
                            "AND COALESCE(fk_organizacao, 0) = @org AND aplicacao = @app)",
                            "curso", idCurso, "ano", anoLetivo, "org", idOrganizacao, "app", aplicacao) = True
        End Function

    End Class

    ''' <summary>
    ''' Reads version 2 criteria together with their per-period weights. Every public read goes
    ''' through Criterios, which fills each criterion's Pesos.
    ''' </summary>
    Public NotInheritable Class CriteriosV2Factory

        Private Sub New()
        End Sub

        ''' <summary>The course's criteria in the application (of the year, when anoLetivo is not 0).</summary>
        Public Shared Function GetCriterios(idCurso As Integer, anoLetivo As Integer, aplicacao As Integer) As List(Of CriteriosAvalV2)
            ' "@ano = 0 OR" makes anoLetivo 0 switch off the year filter. There is no organisation
            ' condition, so criteria of every organisation in the application come back.
            Return Criterios("WHERE fk_curso = @curso AND (@ano = 0 OR anoletivo = @ano) AND aplicacao = @app",
                             "curso", idCurso, "ano", anoLetivo, "app", aplicacao)
        End Function

        ''' <summary>
        ''' The course's criteria for the year and organisation in the application; with ano, only
        ''' those of that curricular year (or of every year).
        ''' </summary>
        Public Shared Function GetCriterios(idCurso As Integer, anoLetivo As Integer, idOrganizacao As Integer, aplicacao As Integer, Optional ano As Integer = 0) As List(Of CriteriosAvalV2)
            ' With ano 2, rows whose ano is NULL, 0 or 2 pass, so criteria for every year are kept
            ' alongside those of year 2. With ano 0 the curricular-year test is skipped. The
            ' organisation test works as in ExistCriteriosNoCurso, so idOrganizacao 0 matches only
            ' criteria with no organisation.
            Return Criterios("WHERE fk_curso = @curso AND (@ano = 0 OR anoletivo = @ano) AND COALESCE(fk_organizacao, 0) = @org AND aplicacao = @app " &
                             "AND (@anocurricular = 0 OR COALESCE(ano, 0) IN (0, @anocurricular))",
                             "curso", idCurso, "ano", anoLetivo, "org", idOrganizacao, "app", aplicacao, "anocurricular", ano)
        End Function

        ''' <summary>
        ''' Results come in key order, not in the order of ids. An id that has no row is simply
        ''' missing from the result.
        ''' </summary>
        Public Shared Function GetSubdominios(ids As List(Of Integer)) As List(Of SubDominios)
            ' An empty or Nothing list returns at once and sends no query.
            If ids Is Nothing OrElse ids.Count = 0 Then Return New List(Of SubDominios)
            ' Duplicates are removed before the array goes to ANY, so ids {3, 3, 1} give two
            ' sub-domains, 1 and then 3.
            Dim dt = DalSql.Q(DalSql.Ident, "SELECT pk_subdominio, designacao FROM subdominio WHERE pk_subdominio = ANY(@ids) ORDER BY pk_subdominio", "ids", ids.Distinct().ToArray())
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) New SubDominios With {
                .Pk_SubDominio = DalSql.V(Of Integer)(r, "pk_subdominio"),
                .Designacao = DalSql.V(Of String)(r, "designacao")}).ToList()
        End Function

        ''' <summary>
        ''' The where text is concatenated into the SQL, so it must be fixed text, with values
        ''' passed only through the name/value pairs as @ parameters.
        ''' </summary>
        Private Shared Function Criterios(where As String, ParamArray nameValues As Object()) As List(Of CriteriosAvalV2)
            Dim dt = DalSql.Q(DalSql.Ident, "SELECT pk_criteriosavalv2, fk_curso, ano, fk_disciplina, fk_grupoopcaodisciplinar, fk_periodoletivo, fk_modulo, fk_dominio, fk_subdominio, peso, datainicio, datafim FROM criteriosavalv2 " &
                              where & " ORDER BY pk_criteriosavalv2", nameValues)
            ' NULL foreign keys (discipline, module, domain and so on) become 0, and NULL dates
            ' stay Nothing.
            Dim l = dt.Rows.Cast(Of DataRow)().Select(Function(r) New CriteriosAvalV2 With {
                .Id = DalSql.V(Of Integer)(r, "pk_criteriosavalv2"),
                .IDCurriculo = DalSql.V(Of Integer)(r, "fk_curso"),
                .Anocurricular = DalSql.V(Of Integer)(r, "ano"),
                .IDDisciplina = DalSql.V(Of Integer)(r, "fk_disciplina"),
                .IDGrupoOpcaoDisciplinar = DalSql.V(Of Integer)(r, "fk_grupoopcaodisciplinar"),
                .IDPeriodoLetivo = DalSql.V(Of Integer)(r, "fk_periodoletivo"),
                .IDModulo = DalSql.V(Of Integer)(r, "fk_modulo"),
                .IDDominio = DalSql.V(Of Integer)(r, "fk_dominio"),
                .IDSubDominio = DalSql.V(Of Integer)(r, "fk_subdominio"),
                .Peso = DalSql.V(Of Decimal)(r, "peso"),
                .DataInico = DalSql.V(Of Date?)(r, "datainicio"),
                .DataFim = DalSql.V(Of Date?)(r, "datafim")}).ToList()
            ' When no criteria are found, the weight query is skipped.
            If l.Count > 0 Then
                ' Keys are primary keys and therefore unique, so ToDictionary cannot fail on a
                ' duplicate.
                Dim byId = l.ToDictionary(Function(c) c.Id)
                ' One query fetches the weights of all criteria. Ordering by periodo means each
                ' Pesos list is built in period order.
                Dim pesos = DalSql.Q(DalSql.Ident, "SELECT fk_criteriosavalv2, periodo, peso FROM criteriosavalv2peso WHERE fk_criteriosavalv2 = ANY(@ids) ORDER BY periodo",
                                     "ids", byId.Keys.ToArray())
                ' Each weight row is added to its own criterion's Pesos. The list is used without
                ' a check for Nothing, so a new CriteriosAvalV2 must already hold one.
                For Each r As DataRow In pesos.Rows
                    byId(DalSql.V(Of Integer)(r, "fk_criteriosavalv2")).Pesos.Add(New CriteriosSemestre.PesoPeriodo With {
                        .Periodo = DalSql.V(Of Integer)(r, "periodo"), .Peso = DalSql.V(Of Decimal)(r, "peso")})
                Next
            End If
            ' Criteria come in key order. A criterion without weight rows keeps its Pesos as
            ' constructed.
            Return l
        End Function

    End Class

End Namespace
