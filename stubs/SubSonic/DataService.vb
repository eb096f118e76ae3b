' Stand-in for the SubSonic data-access library (provider part): opens the connection of a
' provider (a connection string of the settings file) and runs commands over Npgsql.
Imports System.Configuration
Imports Npgsql

Namespace SubSonic

    Public Class DataService

        Public Shared Function GetConnectionString(providerName As String) As String
            Dim cs = ConfigurationManager.ConnectionStrings(providerName)
            If cs Is Nothing OrElse String.IsNullOrEmpty(cs.ConnectionString) Then
                Throw New ConfigurationErrorsException("The settings file has no connection string named '" & providerName & "'.")
            End If
            Return cs.ConnectionString
        End Function

        Friend Shared Function MakeCommand(cn As NpgsqlConnection, sql As String, parameters As IEnumerable(Of KeyValuePair(Of String, Object))) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(Dialect(sql), cn)
            If parameters IsNot Nothing Then
                For Each p In parameters
                    cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
                Next
            End If
            Return cmd
        End Function

        ''' <summary>
        ''' The program's SQL is written for SQL Server; rewrites the SQL Server forms that it uses into
        ''' PostgreSQL before it runs: ODBC escapes ({ fn UCASE(x) } gives upper(x)), CAST(x AS BIT)
        ''' (a boolean) and DELETE without FROM. Quoted literals are left untouched.
        ''' </summary>
        Public Shared Function Dialect(sql As String) As String
            If String.IsNullOrEmpty(sql) Then Return sql
            Dim sb As New Text.StringBuilder(sql.Length)
            Dim i = 0
            While i < sql.Length
                Dim q = sql.IndexOf("'"c, i)
                If q < 0 Then
                    sb.Append(DialectCode(sql.Substring(i), i = 0))
                    Exit While
                End If
                sb.Append(DialectCode(sql.Substring(i, q - i), i = 0))
                ' the literal, with '' as an escaped quote, goes as it is
                Dim e = q + 1
                While e < sql.Length
                    If sql(e) = "'"c Then
                        If e + 1 < sql.Length AndAlso sql(e + 1) = "'"c Then
                            e += 2
                            Continue While
                        End If
                        Exit While
                    End If
                    e += 1
                End While
                ' With no closing quote, e ends at sql.Length. The clamp then copies the rest of
                ' the text unchanged.
                e = Math.Min(e, sql.Length - 1)
                sb.Append(sql, q, e - q + 1)
                i = e + 1
            End While
            Return sb.ToString()
        End Function

        Private Shared ReadOnly OdbcEscape As New Text.RegularExpressions.Regex("\{\s*fn\s+(\w+)\s*(\((?>[^()]+|\((?<d>)|\)(?<-d>))*(?(d)(?!))\))\s*\}", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Private Shared ReadOnly CastAsBit As New Text.RegularExpressions.Regex("\bAS\s+BIT\s*\)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Private Shared ReadOnly DeleteWithoutFrom As New Text.RegularExpressions.Regex("(^|;)(\s*)DELETE\s+(?!FROM\b)", Text.RegularExpressions.RegexOptions.IgnoreCase)

        Private Shared Function DialectCode(code As String, atStart As Boolean) As String
            code = OdbcEscape.Replace(code, Function(m)
                                                Dim fn = m.Groups(1).Value.ToUpperInvariant()
                                                ' Functions other than UCASE and LCASE keep their
                                                ' name and lose only the braces: { fn NOW() } gives
                                                ' NOW().
                                                Dim name = If(fn = "UCASE", "upper", If(fn = "LCASE", "lower", m.Groups(1).Value))
                                                Return name & m.Groups(2).Value
                                            End Function)
            code = CastAsBit.Replace(code, "AS boolean)")
            ' A DELETE is rewritten only at the start of the text or after a semicolon, and
            ' atStart is true only for the chunk before the first literal. For example, DELETE
            ' Tabela WHERE a = 1 gives DELETE FROM Tabela WHERE a = 1.
            Return DeleteWithoutFrom.Replace(code, Function(m) If(m.Groups(1).Value = "" AndAlso Not atStart, m.Value, m.Groups(1).Value & m.Groups(2).Value & "DELETE FROM "))
        End Function


        ''' <summary>Runs a query and returns its rows, the column names spelled as in the SQL text.</summary>
        Public Shared Function GetDataTable(providerName As String, sql As String, parameters As IEnumerable(Of KeyValuePair(Of String, Object))) As DataTable
            Using cn As New NpgsqlConnection(GetConnectionString(providerName))
                cn.Open()
                Using cmd = MakeCommand(cn, sql, parameters)
                    Using rd = cmd.ExecuteReader()
                        Dim dt As New DataTable()
                        dt.Load(rd)
                        RestoreColumnCase(dt, sql)
                        Return dt
                    End Using
                End Using
            End Using
        End Function

        Public Shared Function ExecuteScalar(providerName As String, sql As String, parameters As IEnumerable(Of KeyValuePair(Of String, Object))) As Object
            Using cn As New NpgsqlConnection(GetConnectionString(providerName))
                cn.Open()
                Using cmd = MakeCommand(cn, sql, parameters)
                    Return cmd.ExecuteScalar()
                End Using
            End Using
        End Function

        Public Shared Function ExecuteQuery(providerName As String, sql As String, parameters As IEnumerable(Of KeyValuePair(Of String, Object))) As Integer
            Using cn As New NpgsqlConnection(GetConnectionString(providerName))
                cn.Open()
                Using cmd = MakeCommand(cn, sql, parameters)
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        ''' <summary>A value in the type of its column (as SubSonic types its parameters by the column).</summary>
        Public Shared Function Coerce(value As Object, dataType As DbType) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return DBNull.Value
            Try
                Select Case dataType
                    Case DbType.Boolean
                        If TypeOf value Is String Then
                            Dim s = CStr(value).Trim()
                            If s = "" Then Return DBNull.Value
                            Dim n As Double
                            ' Text counts by its number value where it has one, so 0 gives False
                            ' and 2 gives True. Text that Boolean.Parse rejects is caught below
                            ' and returned unchanged.
                            If Double.TryParse(s, n) Then Return n <> 0
                            Return Boolean.Parse(s)
                        End If
                        Return Convert.ToBoolean(value)
                    Case DbType.Int16 : Return Convert.ToInt16(value)
                    Case DbType.Int32 : Return If(TypeOf value Is Boolean, If(CBool(value), 1, 0), Convert.ToInt32(value))
                    Case DbType.Int64 : Return Convert.ToInt64(value)
                    Case DbType.Decimal, DbType.Currency : Return Convert.ToDecimal(value)
                    Case DbType.Double : Return Convert.ToDouble(value)
                    Case DbType.Single : Return Convert.ToSingle(value)
                    Case DbType.String, DbType.AnsiString, DbType.StringFixedLength, DbType.AnsiStringFixedLength : Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
                    Case DbType.DateTime, DbType.Date, DbType.DateTime2 : Return Convert.ToDateTime(value)
                End Select
            Catch ex As FormatException
            Catch ex As InvalidCastException
            End Try
            Return value
        End Function

        ''' <summary>
        ''' PostgreSQL folds unquoted names to lower case; gives each result column the spelling
        ''' that the SQL text uses for it.
        ''' </summary>
        Public Shared Sub RestoreColumnCase(dt As DataTable, sql As String)
            If dt Is Nothing OrElse String.IsNullOrEmpty(sql) Then Return
            For Each col As DataColumn In dt.Columns
                Dim m = System.Text.RegularExpressions.Regex.Match(sql, "(?<![A-Za-z0-9_])" & System.Text.RegularExpressions.Regex.Escape(col.ColumnName) & "(?![A-Za-z0-9_])", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                ' The first match in the SQL text sets the spelling. A column whose name is not in
                ' the text keeps the name PostgreSQL gave it.
                If m.Success AndAlso m.Value <> col.ColumnName Then col.ColumnName = m.Value
            Next
        End Sub

    End Class

End Namespace
