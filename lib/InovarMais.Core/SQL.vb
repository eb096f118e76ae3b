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
                        SubSonic.DataService.RestoreColumnCase(dt, sql)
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

        Private Shared Function MakeCommand(cn As NpgsqlConnection, sql As String, parameters As DbParameter()) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(SubSonic.DataService.Dialect(sql), cn)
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
