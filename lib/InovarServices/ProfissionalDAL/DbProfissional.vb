Imports InovarMais.Core

Namespace InovarProfissionalDAL.DAL

    ''' <summary>
    ''' Queries of the professional-course services on the professional database (settings'
    ''' connection "Profissional"): values are name/value pairs turned into parameters, and the
    ''' row readers give a neutral value for a missing column or a null.
    ''' </summary>
    Friend Module DbProfissional

        Private Function Pars(nv() As Object) As System.Data.Common.DbParameter()
            Dim l As New List(Of System.Data.Common.DbParameter)
            For i As Integer = 0 To nv.Length - 2 Step 2
                ' A Nothing value becomes DBNull.Value, so the parameter is sent as SQL NULL. The
                ' "@i::date IS NULL" tests in the date-range queries depend on this when no date
                ' is given.
                l.Add(SQL.Parameter(CStr(nv(i)), If(nv(i + 1), DBNull.Value)))
            Next
            Return l.ToArray()
        End Function

        ''' <summary>
        ''' Every query of the professional services runs through here against the Profissional
        ''' database item. The other P* helpers build on it.
        ''' </summary>
        Public Function PQ(sqlText As String, ParamArray nv() As Object) As DataTable
            Return SQL.Q(InovarMais.Core.Shared.BdItem.Profissional, sqlText, Pars(nv))
        End Function

        ''' <summary>
        ''' Statement counterpart of PQ, with parameters built the same way.
        ''' GravaListaRelatoriosConfigurados uses it for its upsert.
        ''' </summary>
        Public Function PX(sqlText As String, ParamArray nv() As Object) As Integer
            Return SQL.X(InovarMais.Core.Shared.BdItem.Profissional, sqlText, Pars(nv))
        End Function

        ''' <summary>First column of the first row, or Nothing.</summary>
        Public Function PS(sqlText As String, ParamArray nv() As Object) As Object
            ' Runs the whole query and keeps only the first cell. No row and a null first cell
            ' both give Nothing, so PInt and PStr can map both to one neutral value.
            Dim dt = PQ(sqlText, nv)
            If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return Nothing
            Return dt.Rows(0)(0)
        End Function

        Public Function PInt(sqlText As String, ParamArray nv() As Object) As Integer
            Dim o = PS(sqlText, nv)
            ' A count(*) comes back as a 64-bit value. CInt narrows it and throws
            ' OverflowException above Int32.MaxValue.
            Return If(o Is Nothing, 0, CInt(o))
        End Function

        Public Function PStr(sqlText As String, ParamArray nv() As Object) As String
            Dim o = PS(sqlText, nv)
            Return If(o Is Nothing, "", CStr(o))
        End Function

        Public Function PInts(sqlText As String, ParamArray nv() As Object) As List(Of Integer)
            ' Rows whose first column is null are skipped, so the list can be shorter than the
            ' result.
            Return PQ(sqlText, nv).Rows.Cast(Of DataRow)().Where(Function(r) Not IsDBNull(r(0))).Select(Function(r) CInt(r(0))).ToList()
        End Function

        Public Function RS(r As DataRow, col As String) As String
            ' A missing column gives the same neutral value as a null. The same reader therefore
            ' works on tables from queries with different column lists.
            If Not r.Table.Columns.Contains(col) OrElse IsDBNull(r(col)) Then Return ""
            Return CStr(r(col))
        End Function

        Public Function RI(r As DataRow, col As String) As Integer
            If Not r.Table.Columns.Contains(col) OrElse IsDBNull(r(col)) Then Return 0
            ' CInt rounds a fractional value to even, so 2.5 gives 2 and 3.5 gives 4.
            Return CInt(r(col))
        End Function

        Public Function RD(r As DataRow, col As String) As Double
            If Not r.Table.Columns.Contains(col) OrElse IsDBNull(r(col)) Then Return 0
            ' Used for sums and hours that may arrive as numeric or double. CDbl converts either
            ' one.
            Return CDbl(r(col))
        End Function

        Public Function RB(r As DataRow, col As String) As Boolean
            If Not r.Table.Columns.Contains(col) OrElse IsDBNull(r(col)) Then Return False
            ' A missing or null flag reads as False, the same as an explicit false.
            Return CBool(r(col))
        End Function

        Public Function RDN(r As DataRow, col As String) As Date?
            If Not r.Table.Columns.Contains(col) OrElse IsDBNull(r(col)) Then Return Nothing
            ' Gives Nothing for a null, so callers can print "" instead of a minimum date.
            Return CDate(r(col))
        End Function

        ''' <summary>An int[] value for "= ANY(@x)".</summary>
        Public Function PArr(values As IEnumerable(Of Integer)) As Integer()
            ' Nothing becomes an empty array, which makes "= ANY(@x)" match no row. That is why
            ' AulasDadas tests cardinality(@t) = 0 to mean all classes. Duplicates are removed
            ' before sending.
            If values Is Nothing Then Return New Integer() {}
            Return values.Distinct().ToArray()
        End Function

        ''' <summary>A table with the given columns (all text unless typed as "name:Type").</summary>
        Public Function NovaTabela(nome As String, ParamArray colunas() As String) As DataTable
            Dim dt As New DataTable(nome)
            For Each c In colunas
                ' "Horas:Double" splits into the name Horas and the type System.Double. The type
                ' part must be a type name in the System namespace, such as Int32, Double or
                ' Boolean.
                Dim p = c.Split(":"c)
                dt.Columns.Add(p(0), If(p.Length > 1, Type.GetType("System." & p(1)), GetType(String)))
            Next
            Return dt
        End Function

        ''' <summary>The name of the class (curricular year description and class name).</summary>
        Public Const SqlNomeTurma As String =
            "SELECT t.designacao, coalesce(a.descricao, '') AS ano, a.ordem FROM turma t LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano WHERE t.pk_turma = @t"

        ''' <summary>Students of a class: enrolment, student, process number, name, order number, situation.</summary>
        Public Const SqlAlunosTurma As String =
            "SELECT m.pk_matricula, m.fk_aluno, m.numeroordemturma, m.fk_turma, m.datasituacao, coalesce(s.abreviatura, '') AS situacao, coalesce(s.activa, true) AS activa, " &
            "coalesce(i.numeroprocesso, 0) AS numeroprocesso, coalesce(i.nome, '') AS nome, i.nascimento " &
            "FROM matricula m LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno LEFT JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaomatricula "

        ''' <summary>The subjects offered to classes: offer, subject, component, curricular year, hours.</summary>
        Public Const SqlDisciplinasOferta As String =
            "SELECT oc.pk_ofertacurricular, oc.fk_turma, d.pk_disciplina, coalesce(d.nomeextenso, '') AS nomeextenso, coalesce(d.sigla, '') AS sigla, " &
            "coalesce(mc.ordem, 0) AS ordem, coalesce(mc.fk_componenteformacao, 0) AS fk_componenteformacao, mc.pk_matrizcurricular, dc.ano, " &
            "coalesce(dc.cargahoraria, 0) AS cargahoraria, coalesce(cf.descricao, '') AS componente " &
            "FROM ofertacurricular oc JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
            "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
            "LEFT JOIN componenteformacao cf ON cf.pk_componenteformacao = mc.fk_componenteformacao "

    End Module

End Namespace
