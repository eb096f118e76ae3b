Imports System.Configuration
Imports Npgsql

Namespace MembershipRolesProfiles

    ''' <summary>The users' database: its connection string is the settings file's "Utilizadores".</summary>
    Friend NotInheritable Class Db

        ''' <summary>
        ''' Default connection-string name. ConnectionString falls back to it when given a null or
        ''' empty name, and both providers start their _connName with it.
        ''' </summary>
        Friend Const ConnectionStringName As String = "Utilizadores"

        ''' <summary>
        ''' Looks the name up in ConfigurationManager.ConnectionStrings and throws
        ''' ConfigurationErrorsException when the entry is absent or empty, so every query fails at
        ''' once on bad settings instead of at connect time.
        ''' </summary>
        Friend Shared Function ConnectionString(Optional name As String = Nothing) As String
            Dim cs = ConfigurationManager.ConnectionStrings(If(String.IsNullOrEmpty(name), ConnectionStringName, name))
            If cs Is Nothing OrElse String.IsNullOrEmpty(cs.ConnectionString) Then
                Throw New ConfigurationErrorsException("The settings file has no connection string named '" & If(name, ConnectionStringName) & "'.")
            End If
            Return cs.ConnectionString
        End Function

        Friend Shared Function Command(cn As NpgsqlConnection, sql As String, ParamArray pars As Object()) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, cn)
            For i = 0 To pars.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(pars(i)), If(pars(i + 1), DBNull.Value))
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' Opens a new connection for each call and loads every row into a DataTable before the
        ''' reader and connection are disposed, so the table stays usable after return.
        ''' </summary>
        Friend Shared Function Q(connName As String, sql As String, ParamArray pars As Object()) As DataTable
            Using cn As New NpgsqlConnection(ConnectionString(connName))
                cn.Open()
                Using cmd = Command(cn, sql, pars), rd = cmd.ExecuteReader()
                    Dim dt As New DataTable()
                    dt.Load(rd)
                    Return dt
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Same pattern for statements without a result set. Returns the affected-row count, which
        ''' callers compare with zero.
        ''' </summary>
        Friend Shared Function X(connName As String, sql As String, ParamArray pars As Object()) As Integer
            Using cn As New NpgsqlConnection(ConnectionString(connName))
                cn.Open()
                Using cmd = Command(cn, sql, pars)
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

    End Class

End Namespace
