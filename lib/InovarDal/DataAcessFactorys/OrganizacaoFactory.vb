' The organisations of the school year (periods, semesters, ...) and their periods (moments).
Imports InovarDal.IdentOrmModel

Namespace InovarDal.DataAcessFactorys

    ''' <summary>
    ''' Every read builds SQL from one of the two column lists plus a fixed where clause, and maps
    ''' rows with ToOrganizacao or ToPeriodo.
    ''' </summary>
    Public NotInheritable Class OrganizacaoFactory

        ''' <summary>
        ''' The trailing space lets a "WHERE ..." text be appended directly.
        ''' </summary>
        Private Const SelOrganizacao As String = "SELECT pk_organizacao, anoletivo, tipo, designacao, disponivel FROM organizacao "
        ''' <summary>
        ''' Same trailing-space rule. Its column list must match the names that ToPeriodo reads.
        ''' </summary>
        Private Const SelPeriodo As String = "SELECT pk_organizacaoperiodo, fk_organizacao, fk_organizacaoperiodobase, designacao, designacaocurta, designacaoextensaintercalarcurta, inicio, fim, temdatafim, intercalar, ativo, periodoclassico FROM organizacaoperiodo "

        Private Sub New()
        End Sub

        ''' <summary>
        ''' tipo is stored as an integer; DalSql.V converts it to TipoOrganizacao through
        ''' Enum.ToObject.
        ''' </summary>
        Private Shared Function ToOrganizacao(r As DataRow) As Organizacao
            Return New Organizacao With {
                .Id = DalSql.V(Of Integer)(r, "pk_organizacao"),
                .AnoLetivo = DalSql.V(Of Integer)(r, "anoletivo"),
                .Tipo = DalSql.V(Of Organizacao.TipoOrganizacao)(r, "tipo"),
                .Designacao = DalSql.V(Of String)(r, "designacao"),
                .Disponivel = DalSql.V(Of Boolean)(r, "disponivel")}
        End Function

        ''' <summary>
        ''' Inicio and Fim are non-nullable, so a NULL date becomes Date's default value. A NULL
        ''' base period becomes 0.
        ''' </summary>
        Private Shared Function ToPeriodo(r As DataRow) As OrganizacaoPeriodo
            Return New OrganizacaoPeriodo With {
                .Id = DalSql.V(Of Integer)(r, "pk_organizacaoperiodo"),
                .IdOrganizacao = DalSql.V(Of Integer)(r, "fk_organizacao"),
                .IdOrganizacaoPeriodoBase = DalSql.V(Of Integer)(r, "fk_organizacaoperiodobase"),
                .Designacao = DalSql.V(Of String)(r, "designacao"),
                .DesignacaoCurta = DalSql.V(Of String)(r, "designacaocurta"),
                .DesignacaoExtensaIntercalarCurta = DalSql.V(Of String)(r, "designacaoextensaintercalarcurta"),
                .Inicio = DalSql.V(Of Date)(r, "inicio"),
                .Fim = DalSql.V(Of Date)(r, "fim"),
                .TemDataFim = DalSql.V(Of Boolean)(r, "temdatafim"),
                .Intercalar = DalSql.V(Of Boolean)(r, "intercalar"),
                .Ativo = DalSql.V(Of Boolean)(r, "ativo"),
                .PeriodoClassico = DalSql.V(Of Integer)(r, "periodoclassico")}
        End Function

        ''' <summary>
        ''' Ordered by key, so FirstOrDefault in the callers returns the organisation with the
        ''' lowest key.
        ''' </summary>
        Private Shared Function Organizacoes(where As String, ParamArray nameValues As Object()) As List(Of Organizacao)
            Return DalSql.Q(DalSql.Ident, SelOrganizacao & where & " ORDER BY pk_organizacao", nameValues).Rows.Cast(Of DataRow)().Select(AddressOf ToOrganizacao).ToList()
        End Function

        ''' <summary>
        ''' Ordered by start date and then by key. If several periods are active, GetPeriodoAtivo
        ''' returns the one that starts earliest.
        ''' </summary>
        Private Shared Function Periodos(where As String, ParamArray nameValues As Object()) As List(Of OrganizacaoPeriodo)
            Return DalSql.Q(DalSql.Ident, SelPeriodo & where & " ORDER BY inicio, pk_organizacaoperiodo", nameValues).Rows.Cast(Of DataRow)().Select(AddressOf ToPeriodo).ToList()
        End Function

        ''' <summary>The organisation with its periods, or Nothing.</summary>
        Public Shared Function GetById(id As Integer) As Organizacao
            ' Filtering on the key gives at most one row.
            Dim o = Organizacoes("WHERE pk_organizacao = @id", "id", id).FirstOrDefault()
            ' Only this method fills Periodos, using a second query. The other organisation reads
            ' leave Periodos as constructed.
            If o IsNot Nothing Then o.Periodos = GetPeriodoByIdOrganizacao(o.Id)
            Return o
        End Function

        ''' <summary>
        ''' Periods are not loaded here.
        ''' </summary>
        Public Shared Function GetByAnoLetivo(anoLetivo As Integer) As List(Of Organizacao)
            Return Organizacoes("WHERE anoletivo = @ano", "ano", anoLetivo)
        End Function

        ''' <summary>The organisations of the year that the classes may use.</summary>
        Public Shared Function GetDisponiveisByAnoLetivo(anoLetivo As Integer) As List(Of Organizacao)
            ' disponivel is a boolean column, so it serves as the condition on its own.
            Return Organizacoes("WHERE anoletivo = @ano AND disponivel", "ano", anoLetivo)
        End Function

        ''' <summary>The first organisation of a type in the year, or Nothing.</summary>
        Public Shared Function GetByAnoLetivoETipo(anoLetivo As Integer, tipo As Organizacao.TipoOrganizacao) As Organizacao
            ' The enum is sent as its integer value, matching how ToOrganizacao reads it.
            Return Organizacoes("WHERE anoletivo = @ano AND tipo = @tipo", "ano", anoLetivo, "tipo", CInt(tipo)).FirstOrDefault()
        End Function

        ''' <summary>The id of the first organisation of a type in the year, or 0.</summary>
        Public Shared Function GetIdByAnoLetivoETipo(anoLetivo As Integer, tipo As Organizacao.TipoOrganizacao) As Integer
            ' Reuses GetByAnoLetivoETipo, so with two organisations of one type the lower key
            ' wins.
            Dim o = GetByAnoLetivoETipo(anoLetivo, tipo)
            ' 0 stands for "none" and is never a real key returned from the row.
            Return If(o Is Nothing, 0, o.Id)
        End Function

        ''' <summary>
        ''' Includes both intercalar and normal periods, ordered by start date.
        ''' </summary>
        Public Shared Function GetPeriodoByIdOrganizacao(idOrganizacao As Integer) As List(Of OrganizacaoPeriodo)
            Return Periodos("WHERE fk_organizacao = @id", "id", idOrganizacao)
        End Function

        ''' <summary>The periods of the organisations; only the active ones when apenasAtivos.</summary>
        Public Shared Function GetPeriodos(idsOrganizacao As List(Of Integer), apenasAtivos As Boolean) As List(Of OrganizacaoPeriodo)
            ' Empty or Nothing returns at once and sends no query.
            If idsOrganizacao Is Nothing OrElse idsOrganizacao.Count = 0 Then Return New List(Of OrganizacaoPeriodo)
            ' Only fixed text is appended for apenasAtivos; the ids travel as an array parameter.
            Return Periodos("WHERE fk_organizacao = ANY(@ids)" & If(apenasAtivos, " AND ativo", ""), "ids", idsOrganizacao.ToArray())
        End Function

        ''' <summary>
        ''' Keeps only the main periods and drops the intercalar moments.
        ''' </summary>
        Public Shared Function GetPeriodosSemIntercalares(idOrganizacao As Integer) As List(Of OrganizacaoPeriodo)
            Return Periodos("WHERE fk_organizacao = @id AND NOT intercalar", "id", idOrganizacao)
        End Function

        ''' <summary>The intercalar moments of a period, by start date.</summary>
        Public Shared Function GetPeriodosIntercalares(idPeriodoBase As Integer) As List(Of OrganizacaoPeriodo)
            ' Filters on the base period rather than the organisation, so only moments linked to
            ' that period come back.
            Return Periodos("WHERE fk_organizacaoperiodobase = @id AND intercalar", "id", idPeriodoBase)
        End Function

        ''' <summary>
        ''' Gives Nothing for an unknown key.
        ''' </summary>
        Public Shared Function GetPeriodoById(id As Integer) As OrganizacaoPeriodo
            Return Periodos("WHERE pk_organizacaoperiodo = @id", "id", id).FirstOrDefault()
        End Function

        ''' <summary>The active period of the organisation, or Nothing.</summary>
        Public Shared Function GetPeriodoAtivo(idOrganizacao As Integer) As OrganizacaoPeriodo
            ' If nothing is active, the result is Nothing.
            Return Periodos("WHERE fk_organizacao = @id AND ativo", "id", idOrganizacao).FirstOrDefault()
        End Function

        ''' <summary>The id of the active period of the organisation, or 0.</summary>
        Public Shared Function GetIdPeriodoAtivo(idOrganizacao As Integer) As Integer
            ' Same tie rule as GetPeriodoAtivo: the earliest active period by start date.
            Dim p = GetPeriodoAtivo(idOrganizacao)
            Return If(p Is Nothing, 0, p.Id)
        End Function

    End Class

End Namespace
