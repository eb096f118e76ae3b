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
            Dim cmd As New NpgsqlCommand(sql, cn)
            If parameters IsNot Nothing Then
                For Each p In parameters
                    cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
                Next
            End If
            Return cmd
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
                If m.Success AndAlso m.Value <> col.ColumnName Then col.ColumnName = m.Value
            Next
        End Sub

    End Class

End Namespace
