Imports System.Linq.Expressions
Imports System.Reflection

Namespace InovarDal.IdentOrmModel

    ''' <summary>A class statistics report of the meeting minutes, saved as JSON (table relatorioestatisticoturma).</summary>
    Public Class RelatorioEstatisticoTurma
        ''' <summary>
        ''' The key that Save and DeleteByIdParam use. A value of 0 makes Save insert a row and
        ''' write the generated key back here.
        ''' </summary>
        Public Property Id As Integer
        Public Property AnoLetivo As Integer
        ''' <summary>The application (InovarMais.Core.Shared.AppItem) whose class it is.</summary>
        Public Property App As Integer
        Public Property Data As Date
        Public Property IdMomento As Integer
        Public Property IdTurma As Integer
        Public Property Title As String
        ''' <summary>
        ''' The report's content as JSON text; Save writes it like any other property.
        ''' </summary>
        Public Property Dados As String
    End Class

End Namespace

Namespace InovarDal

    ''' <summary>
    ''' Reads and writes of the program's typed records (InovarDal.IdentOrmModel) on the main
    ''' database (settings' connection "Inovar"): a record's table is its class name, a column its
    ''' property name, and the key the property Id. Saved records keep who saved them in the
    ''' table's column utilizador.
    ''' </summary>
    Public NotInheritable Class IdentDataConnection

        ''' <summary>
        ''' Only shared members, so the class is never instantiated.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' A single shared instance that holds no connection; each OpenDbConnection call opens a
        ''' new one.
        ''' </summary>
        Private Shared ReadOnly _factory As New IdentDbFactory

        Public Shared ReadOnly Property DBFactory As IdentDbFactory
            Get
                Return _factory
            End Get
        End Property

        ''' <summary>Opens connections to the main database.</summary>
        Public Class IdentDbFactory
            ''' <summary>
            ''' Returns an already opened connection that the caller owns and must dispose. Every
            ''' method here wraps it in Using.
            ''' </summary>
            Public Function OpenDbConnection() As IDbConnection
                Dim cn As New Npgsql.NpgsqlConnection(SubSonic.DataService.GetConnectionString("Inovar"))
                cn.Open()
                Return cn
            End Function
        End Class

        ''' <summary>The value of the field of the first record that the filter accepts; Nothing (the type's default) when none.</summary>
        Public Shared Function GetScalar(Of T, TField)(campo As Expression(Of Func(Of T, TField)), filtro As Expression(Of Func(Of T, Boolean))) As TField
            ' Condicao appends the filter's values here; position k becomes parameter @pk.
            Dim pars As New List(Of Object)
            ' For example, Function(x) x.Title with Function(x) x.IdTurma = 5 AndAlso x.App = 2
            ' gives "SELECT Title FROM RelatorioEstatisticoTurma WHERE (IdTurma = @p0 AND App =
            ' @p1) LIMIT 1" with values [5, 2]. There is no ORDER BY, so with several matches the
            ' row is whichever the database returns first.
            Dim sql = "SELECT " & Coluna(campo.Body, campo.Parameters(0)) & " FROM " & GetType(T).Name & " WHERE " & Condicao(filtro.Body, filtro.Parameters(0), pars) & " LIMIT 1"
            Using cn = DBFactory.OpenDbConnection(), cmd = Comando(cn, sql, pars)
                Dim v = cmd.ExecuteScalar()
                ' No row and a NULL value give the same result, so the two cannot be told apart.
                If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
                ' The Nullable wrapper is removed before converting, and CType wraps the result
                ' back. Invariant culture keeps number and date conversion independent of the
                ' server's locale.
                Dim tipo = If(Nullable.GetUnderlyingType(GetType(TField)), GetType(TField))
                Return CType(Convert.ChangeType(v, tipo, Globalization.CultureInfo.InvariantCulture), TField)
            End Using
        End Function

        ''' <summary>
        ''' Writes the record: a new one (Id 0) is inserted and gets its key, another updates the
        ''' row of its key; utilizador (who saved it) goes to the column utilizador.
        ''' </summary>
        Public Shared Function Save(Of T)(registo As T, utilizador As String) As T
            ' Only public, non-indexed instance properties that can be both read and written
            ' become columns, so a read-only property is neither written nor required as a column.
            Dim props = GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0).ToList()
            ' First throws when the type has no property named Id in any casing, so such types
            ' cannot be saved.
            Dim chave = props.First(Function(p) String.Equals(p.Name, "Id", StringComparison.OrdinalIgnoreCase))
            Dim campos = props.Where(Function(p) p IsNot chave).ToList()
            Dim pars As New List(Of Object)
            ' Parameters follow the property order in campos. Valor stores Nothing as DBNull and
            ' enums as integers.
            For Each p In campos
                pars.Add(Valor(p.GetValue(registo, Nothing)))
            Next
            ' utilizador goes last, matching the "utilizador" name appended to nomes, so nomes(k)
            ' always pairs with @pk.
            pars.Add(If(utilizador, ""))
            Dim nomes = campos.Select(Function(p) p.Name).Concat({"utilizador"}).ToList()
            ' The Id property must hold a value that CInt can convert.
            Dim id = CInt(chave.GetValue(registo, Nothing))
            Using cn = DBFactory.OpenDbConnection()
                If id = 0 Then
                    ' For a type with Id, A and B this produces "INSERT INTO T (A, B, utilizador)
                    ' VALUES (@p0, @p1, @p2) RETURNING Id".
                    Dim sql = "INSERT INTO " & GetType(T).Name & " (" & String.Join(", ", nomes) & ") VALUES (" &
                              String.Join(", ", Enumerable.Range(0, nomes.Count).Select(Function(k) "@p" & k)) & ") RETURNING " & chave.Name
                    Using cmd = Comando(cn, sql, pars)
                        ' The generated key is written into the same object that is returned.
                        chave.SetValue(registo, Convert.ToInt32(cmd.ExecuteScalar()), Nothing)
                    End Using
                Else
                    ' The key is added after every column value, so its parameter index is
                    ' nomes.Count.
                    pars.Add(id)
                    ' Continuing the example: "UPDATE T SET A = @p0, B = @p1, utilizador = @p2
                    ' WHERE Id = @p3". An Id with no row updates nothing and raises no error.
                    Dim sql = "UPDATE " & GetType(T).Name & " SET " & String.Join(", ", Enumerable.Range(0, nomes.Count).Select(Function(k) nomes(k) & " = @p" & k)) &
                              " WHERE " & chave.Name & " = @p" & nomes.Count
                    Using cmd = Comando(cn, sql, pars)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
            End Using
            Return registo
        End Function

        ''' <summary>Deletes the record of the key.</summary>
        Public Shared Sub DeleteByIdParam(Of T)(id As Integer)
            ' The key column is written as "id" here, not taken from the property name as Save
            ' does.
            Using cn = DBFactory.OpenDbConnection(), cmd = Comando(cn, "DELETE FROM " & GetType(T).Name & " WHERE id = @p0", New List(Of Object) From {id})
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' Nothing becomes DBNull and an enum becomes its Int32 value; any other value passes
        ''' through unchanged.
        ''' </summary>
        Private Shared Function Valor(v As Object) As Object
            If v Is Nothing Then Return DBNull.Value
            If v.GetType().IsEnum Then Return Convert.ToInt32(v)
            Return v
        End Function

        Private Shared Function Comando(cn As IDbConnection, sql As String, pars As List(Of Object)) As IDbCommand
            Dim cmd = cn.CreateCommand()
            cmd.CommandText = sql
            For k = 0 To pars.Count - 1
                Dim p = cmd.CreateParameter()
                p.ParameterName = "p" & k
                p.Value = If(pars(k), DBNull.Value)
                cmd.Parameters.Add(p)
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' VB wraps members in Convert nodes, for example on enum or nullable comparisons, so these
        ''' are peeled off first. The member must belong directly to the lambda's parameter:
        ''' x.IdTurma is accepted, while x.Data.Year is rejected because its owner is x.Data.
        ''' </summary>
        Private Shared Function Coluna(e As Expression, linha As ParameterExpression) As String
            While e.NodeType = ExpressionType.Convert OrElse e.NodeType = ExpressionType.ConvertChecked
                e = CType(e, UnaryExpression).Operand
            End While
            Dim m = TryCast(e, MemberExpression)
            If m Is Nothing OrElse m.Expression IsNot linha Then Throw New NotSupportedException("O campo " & e.ToString() & " não é uma coluna do registo.")
            Return m.Member.Name
        End Function

        ''' <summary>The filter as SQL: comparisons of a column with a value (given as parameters), joined by And/Or.</summary>
        Private Shared Function Condicao(e As Expression, linha As ParameterExpression, pars As List(Of Object)) As String
            ' Recurses through And/Or nodes down to single comparisons, adding values to pars from
            ' left to right.
            Select Case e.NodeType
                Case ExpressionType.AndAlso, ExpressionType.And
                    Dim b = CType(e, BinaryExpression)
                    ' Each pair is wrapped in parentheses, so the lambda's grouping survives in
                    ' SQL.
                    Return "(" & Condicao(b.Left, linha, pars) & " AND " & Condicao(b.Right, linha, pars) & ")"
                Case ExpressionType.OrElse, ExpressionType.Or
                    Dim b = CType(e, BinaryExpression)
                    Return "(" & Condicao(b.Left, linha, pars) & " OR " & Condicao(b.Right, linha, pars) & ")"
                ' The column must be on the left. "5 = x.Id" fails in Coluna because its left side
                ' is not a member of the row.
                Case ExpressionType.Equal, ExpressionType.NotEqual, ExpressionType.LessThan, ExpressionType.LessThanOrEqual, ExpressionType.GreaterThan, ExpressionType.GreaterThanOrEqual
                    Dim b = CType(e, BinaryExpression)
                    Dim esq = b.Left, dir = b.Right
                    Dim cmp = TryCast(esq, MethodCallExpression)
                    ' A VB string comparison compiles to CompareString(a, b, …) compared with 0.
                    ' Unwrapping it makes x.Title = "a" become "Title = @p0".
                    If cmp IsNot Nothing AndAlso cmp.Method.Name = "CompareString" Then
                        esq = cmp.Arguments(0)
                        dir = cmp.Arguments(1)
                    End If
                    Dim op = If(e.NodeType = ExpressionType.Equal, "=", If(e.NodeType = ExpressionType.NotEqual, "<>", If(e.NodeType = ExpressionType.LessThan, "<",
                             If(e.NodeType = ExpressionType.LessThanOrEqual, "<=", If(e.NodeType = ExpressionType.GreaterThan, ">", ">=")))))
                    ' The right side is compiled and run now, so a captured variable is sent with
                    ' its value at call time.
                    pars.Add(Valor(Expression.Lambda(dir).Compile().DynamicInvoke()))
                    ' The parameter number is the index of the value just added.
                    Return Coluna(esq, linha) & " " & op & " @p" & (pars.Count - 1)
            End Select
            ' Any other node, such as a method call, Not, or a bare boolean member, has no
            ' translation and throws.
            Throw New NotSupportedException("O filtro " & e.ToString() & " não tem tradução em SQL.")
        End Function

    End Class

End Namespace
