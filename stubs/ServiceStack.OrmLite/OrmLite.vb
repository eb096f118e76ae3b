' Stand-in for ServiceStack.OrmLite (the micro-ORM; no package of it is available here): the
' typed query expression and the list read that the program calls, over any open IDbConnection.
' A type's table is its class name and a column is its property name (PostgreSQL folds both to
' lower case).

Imports System.Linq.Expressions
Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace ServiceStack.OrmLite

    Public Module OrmLiteReadApi

        ''' <summary>The rows of the SELECT, each as a new T whose properties take the columns of the same name (case ignored).</summary>
        <Extension>
        Public Function SqlList(Of T As New)(db As IDbConnection, sql As String) As List(Of T)
            Dim r As New List(Of T)
            Using cmd = db.CreateCommand()
                cmd.CommandText = sql
                Using rd = cmd.ExecuteReader()
                    Dim props = GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.CanWrite AndAlso p.GetIndexParameters().Length = 0).ToList()
                    While rd.Read()
                        Dim item As Object = New T()
                        For c = 0 To rd.FieldCount - 1
                            Dim nome = rd.GetName(c)
                            Dim p = props.FirstOrDefault(Function(x) String.Equals(x.Name, nome, StringComparison.OrdinalIgnoreCase))
                            If p Is Nothing OrElse rd.IsDBNull(c) Then Continue For
                            p.SetValue(item, Converte(rd.GetValue(c), p.PropertyType), Nothing)
                        Next
                        r.Add(CType(item, T))
                    End While
                End Using
            End Using
            Return r
        End Function

        ''' <summary>A new query over T's table.</summary>
        <Extension>
        Public Function CreateExpression(Of T)(db As IDbConnection) As SqlExpression(Of T)
            ' The connection argument is ignored, so every query comes out in one SQL form
            ' whatever database it targets; OrmLite instead builds the expression from the
            ' connection's dialect provider, which decides quoting and literal syntax.
            Return New SqlExpression(Of T)()
        End Function

        Friend Function Converte(v As Object, destino As Type) As Object
            Dim t = If(Nullable.GetUnderlyingType(destino), destino)
            If t.IsInstanceOfType(v) Then Return v
            If t.IsEnum Then Return [Enum].ToObject(t, Convert.ToInt64(v))
            Return Convert.ChangeType(v, t, Globalization.CultureInfo.InvariantCulture)
        End Function

    End Module

    ''' <summary>A SELECT over T's table built from typed lambdas: the columns, the filter and the order.</summary>
    Public Class SqlExpression(Of T)

        Private _colunas As String = "*"
        Private ReadOnly _filtros As New List(Of String)
        Private ReadOnly _ordem As New List(Of String)

        Public Function [Select](Of TKey)(campos As Expression(Of Func(Of T, TKey))) As SqlExpression(Of T)
            Dim corpo = campos.Body
            Dim n = TryCast(corpo, NewExpression)
            If n IsNot Nothing Then
                _colunas = String.Join(", ", n.Arguments.Select(Function(a) SqlTradutor.Traduz(a, campos.Parameters(0))))
            Else
                _colunas = SqlTradutor.Traduz(corpo, campos.Parameters(0))
            End If
            Return Me
        End Function

        Public Function Where(filtro As Expression(Of Func(Of T, Boolean))) As SqlExpression(Of T)
            _filtros.Add("(" & SqlTradutor.Traduz(filtro.Body, filtro.Parameters(0)) & ")")
            Return Me
        End Function

        Public Function OrderBy(Of TKey)(campo As Expression(Of Func(Of T, TKey))) As SqlExpression(Of T)
            _ordem.Add(SqlTradutor.Traduz(campo.Body, campo.Parameters(0)))
            Return Me
        End Function

        Public Function OrderByDescending(Of TKey)(campo As Expression(Of Func(Of T, TKey))) As SqlExpression(Of T)
            _ordem.Add(SqlTradutor.Traduz(campo.Body, campo.Parameters(0)) & " DESC")
            Return Me
        End Function

        ''' <summary>The SELECT statement, with the values of the lambdas written in as literals.</summary>
        Public Function ToSelectStatement() As String
            ' The table name is the bare class name and column names are also written unquoted,
            ' unlike OrmLite, which takes the name from an [Alias] attribute when present and
            ' quotes table and column names through its dialect provider.
            Dim sql = "SELECT " & _colunas & " FROM " & GetType(T).Name
            If _filtros.Count > 0 Then sql &= " WHERE " & String.Join(" AND ", _filtros)
            If _ordem.Count > 0 Then sql &= " ORDER BY " & String.Join(", ", _ordem)
            Return sql
        End Function

    End Class

    ''' <summary>Turns the body of a lambda over a row into SQL: its members are columns, anything else is evaluated and written as a literal.</summary>
    Friend Module SqlTradutor

        Public Function Traduz(e As Expression, linha As ParameterExpression) As String
            Select Case e.NodeType
                Case ExpressionType.AndAlso, ExpressionType.And
                    Dim b = CType(e, BinaryExpression)
                    Return "(" & Traduz(b.Left, linha) & " AND " & Traduz(b.Right, linha) & ")"
                Case ExpressionType.OrElse, ExpressionType.Or
                    Dim b = CType(e, BinaryExpression)
                    Return "(" & Traduz(b.Left, linha) & " OR " & Traduz(b.Right, linha) & ")"
                Case ExpressionType.Equal, ExpressionType.NotEqual, ExpressionType.LessThan, ExpressionType.LessThanOrEqual, ExpressionType.GreaterThan, ExpressionType.GreaterThanOrEqual
                    Dim b = CType(e, BinaryExpression)
                    Dim esq = b.Left, dir = b.Right
                    ' Visual Basic compares strings through CompareString(a, b, textCompare) = 0.
                    Dim cmp = TryCast(esq, MethodCallExpression)
                    If cmp IsNot Nothing AndAlso cmp.Method.Name = "CompareString" Then
                        esq = cmp.Arguments(0)
                        dir = cmp.Arguments(1)
                    End If
                    Dim a = Traduz(esq, linha), c = Traduz(dir, linha)
                    If c = "NULL" AndAlso (e.NodeType = ExpressionType.Equal OrElse e.NodeType = ExpressionType.NotEqual) Then
                        Return a & If(e.NodeType = ExpressionType.Equal, " IS NULL", " IS NOT NULL")
                    End If
                    Return a & " " & Operador(e.NodeType) & " " & c
                Case ExpressionType.Not
                    Return "NOT (" & Traduz(CType(e, UnaryExpression).Operand, linha) & ")"
                Case ExpressionType.Convert, ExpressionType.ConvertChecked
                    Dim u = CType(e, UnaryExpression)
                    If UsaLinha(u.Operand, linha) Then Return Traduz(u.Operand, linha)
                Case ExpressionType.MemberAccess
                    Dim m = CType(e, MemberExpression)
                    If m.Expression IsNot Nothing AndAlso m.Expression Is linha Then Return m.Member.Name
            End Select
            ' Any other use of the row, such as a method call on a column like
            ' x.Name.StartsWith("a"), throws here, unlike OrmLite, which translates StartsWith,
            ' EndsWith and Contains on a string column into LIKE.
            If UsaLinha(e, linha) Then Throw New NotSupportedException("A expressão " & e.ToString() & " não tem tradução em SQL.")
            Return Literal(Expression.Lambda(e).Compile().DynamicInvoke())
        End Function

        Private Function Operador(t As ExpressionType) As String
            Select Case t
                Case ExpressionType.Equal : Return "="
                Case ExpressionType.NotEqual : Return "<>"
                Case ExpressionType.LessThan : Return "<"
                Case ExpressionType.LessThanOrEqual : Return "<="
                Case ExpressionType.GreaterThan : Return ">"
                Case Else : Return ">="
            End Select
        End Function

        Private Function UsaLinha(e As Expression, linha As ParameterExpression) As Boolean
            Dim v As New Procura(linha)
            v.Visit(e)
            Return v.Achou
        End Function

        Public Function Literal(v As Object) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return "NULL"
            If TypeOf v Is String OrElse TypeOf v Is Char Then Return "'" & v.ToString().Replace("'", "''") & "'"
            If TypeOf v Is Date Then Return "'" & CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture) & "'"
            If TypeOf v Is Boolean Then Return If(CBool(v), "TRUE", "FALSE")
            If v.GetType().IsEnum Then Return Convert.ToInt64(v).ToString(Globalization.CultureInfo.InvariantCulture)
            Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Class Procura
            Inherits ExpressionVisitor
            Private ReadOnly _linha As ParameterExpression
            Public Achou As Boolean
            Public Sub New(linha As ParameterExpression)
                _linha = linha
            End Sub
            Protected Overrides Function VisitParameter(node As ParameterExpression) As Expression
                If node Is _linha Then Achou = True
                Return node
            End Function
        End Class

    End Module

End Namespace
