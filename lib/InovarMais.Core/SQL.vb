Imports System.Configuration
Imports System.Data.Common
Imports InovarMais.Core.Shared
Imports Npgsql

Namespace InovarMais.Core

    ''' <summary>
    ''' Plain access to the program's databases: queries return DataTables, values travel as
    ''' parameters. Connection strings come from the settings file, one per BdItem, named after it.
    ''' </summary>
    Public NotInheritable Class SQL

        Private Sub New()
        End Sub

        ''' <summary>No parameters.</summary>
        Public Shared ReadOnly Property EmptyParam As DbParameter()
            Get
                Return New DbParameter() {}
            End Get
        End Property

        Public Shared Function GetConnectionString(bd As BdItem) As String
            Dim cs = ConfigurationManager.ConnectionStrings(bd.ToString())
            If cs Is Nothing OrElse String.IsNullOrEmpty(cs.ConnectionString) Then
                Throw New ConfigurationErrorsException("The settings file has no connection string named '" & bd.ToString() & "'.")
            End If
            Return cs.ConnectionString
        End Function

        ''' <summary>The name of the database that the BdItem's connection string opens.</summary>
        Public Shared Function GetBdName(bd As BdItem) As String
            Return New NpgsqlConnectionStringBuilder(GetConnectionString(bd)).Database
        End Function

        Public Shared Function Parameter(Of T)(name As String, value As T) As DbParameter
            Return Parameter(name, CObj(value))
        End Function

        Public Shared Function Parameter(name As String, value As Object) As DbParameter
            Dim p As New NpgsqlParameter()
            p.ParameterName = name.TrimStart("@"c, ":"c)
            p.Value = If(value Is Nothing, DBNull.Value, value)
            Return p
        End Function

        ''' <summary>Runs a query on the BdItem's database and returns its rows.</summary>
        Public Shared Function Q(bd As BdItem, sql As String, ParamArray parameters As DbParameter()) As DataTable
            Return Q(GetConnectionString(bd), sql, parameters)
        End Function

        ''' <summary>Runs a query on the database of a connection string and returns its rows.</summary>
        Public Shared Function Q(connectionString As String, sql As String, ParamArray parameters As DbParameter()) As DataTable
            Using cn As New NpgsqlConnection(connectionString)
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

        ''' <summary>Runs a command on the BdItem's database; returns the number of rows it touched.</summary>
        Public Shared Function X(bd As BdItem, sql As String, ParamArray parameters As DbParameter()) As Integer
            Return X(GetConnectionString(bd), sql, parameters)
        End Function

        Public Shared Function X(connectionString As String, sql As String, ParamArray parameters As DbParameter()) As Integer
            Using cn As New NpgsqlConnection(connectionString)
                cn.Open()
                Using cmd = MakeCommand(cn, sql, parameters)
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' PostgreSQL folds unquoted names to lower case; gives each result column the spelling
        ''' that the query's text uses for it.
        ''' </summary>
        Private Shared Sub RestoreColumnCase(dt As DataTable, sql As String)
            If String.IsNullOrEmpty(sql) Then Return
            For Each col As DataColumn In dt.Columns
                Dim m = Text.RegularExpressions.Regex.Match(sql, "(?<![A-Za-z0-9_])" & Text.RegularExpressions.Regex.Escape(col.ColumnName) & "(?![A-Za-z0-9_])", Text.RegularExpressions.RegexOptions.IgnoreCase)
                If m.Success AndAlso m.Value <> col.ColumnName Then col.ColumnName = m.Value
            Next
        End Sub

        ''' <summary>
        ''' The program's SQL is written for SQL Server; rewrites the SQL Server forms that it uses into
        ''' PostgreSQL before it runs: ODBC escapes ({ fn UCASE(x) } gives upper(x)), CAST(x AS BIT)
        ''' (a boolean) and DELETE without FROM. Quoted literals are left untouched.
        ''' </summary>
        Friend Shared Function Dialect(sql As String) As String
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
                                                Dim name = If(fn = "UCASE", "upper", If(fn = "LCASE", "lower", m.Groups(1).Value))
                                                Return name & m.Groups(2).Value
                                            End Function)
            code = CastAsBit.Replace(code, "AS boolean)")
            Return DeleteWithoutFrom.Replace(code, Function(m) If(m.Groups(1).Value = "" AndAlso Not atStart, m.Value, m.Groups(1).Value & m.Groups(2).Value & "DELETE FROM "))
        End Function

        Private Shared Function MakeCommand(cn As NpgsqlConnection, sql As String, parameters As DbParameter()) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(Dialect(sql), cn)
            If parameters IsNot Nothing Then
                For Each p In parameters
                    If p Is Nothing Then Continue For
                    If TypeOf p Is NpgsqlParameter Then
                        cmd.Parameters.Add(DirectCast(p, NpgsqlParameter).Clone())
                    Else
                        cmd.Parameters.AddWithValue(p.ParameterName.TrimStart("@"c, ":"c), If(p.Value, DBNull.Value))
                    End If
                Next
            End If
            Return cmd
        End Function

    End Class

End Namespace
