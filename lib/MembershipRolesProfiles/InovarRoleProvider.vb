Imports System.Collections.Specialized
Imports System.Web.Security

Namespace MembershipRolesProfiles

    ''' <summary>
    ''' Roles over the application's profiles: PerfilDaAplicacao (the roles of the Aplicacao whose
    ''' Nome is applicationName) and UtilizadorNoPerfil (the users in each).
    ''' </summary>
    Public Class InovarRoleProvider
        Inherits RoleProvider

        ''' <summary>
        ''' Connection-string name for every Db call. Initialize may replace it.
        ''' </summary>
        Private _connName As String = Db.ConnectionStringName
        Private _appName As String = "INOVARALUNOS"

        ''' <summary>
        ''' Same settings handling as the membership provider: a default name, then the custom keys
        ''' are read and removed before the base call.
        ''' </summary>
        Public Overrides Sub Initialize(name As String, config As NameValueCollection)
            If String.IsNullOrEmpty(name) Then name = "InovarRoleProvider"
            If config IsNot Nothing Then
                If Not String.IsNullOrEmpty(config("connectionStringName")) Then _connName = config("connectionStringName")
                If Not String.IsNullOrEmpty(config("applicationName")) Then _appName = config("applicationName")
                config.Remove("connectionStringName")
                config.Remove("applicationName")
            End If
            MyBase.Initialize(name, config)
        End Sub

        Public Overrides Property ApplicationName As String
            Get
                Return _appName
            End Get
            Set(value As String)
                _appName = value
            End Set
        End Property

        Private Const FromRoles As String = " FROM PerfilDaAplicacao INNER JOIN Aplicacao ON PerfilDaAplicacao.FK_Aplicacao = Aplicacao.PK_Aplicacao WHERE UPPER(Aplicacao.Nome) = UPPER(@app)"
        Private Const FromUserRoles As String = " FROM UtilizadorNoPerfil INNER JOIN Utilizador ON UtilizadorNoPerfil.FK_Utilizador = Utilizador.PK_Utilizador" &
            " INNER JOIN PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao" &
            " INNER JOIN Aplicacao ON PerfilDaAplicacao.FK_Aplicacao = Aplicacao.PK_Aplicacao WHERE UPPER(Aplicacao.Nome) = UPPER(@app)"

        ''' <summary>
        ''' Takes the first column of each row as a string, in query order.
        ''' </summary>
        Private Shared Function Names(dt As DataTable) As String()
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()
        End Function

        Public Overrides Function GetRolesForUser(username As String) As String()
            ' DISTINCT collapses repeated links, and ORDER BY 1 sorts the names.
            Return Names(Db.Q(_connName, "SELECT DISTINCT PerfilDaAplicacao.Nome" & FromUserRoles & " AND UPPER(Utilizador.Username) = UPPER(@u) ORDER BY 1", "app", _appName, "u", username))
        End Function

        Public Overrides Function IsUserInRole(username As String, roleName As String) As Boolean
            ' Fetches all of the user's roles and compares them in memory ignoring case, one query
            ' per call.
            Return GetRolesForUser(username).Any(Function(r) String.Equals(r, roleName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Function GetUsersInRole(roleName As String) As String()
            Return Names(Db.Q(_connName, "SELECT DISTINCT Utilizador.Username" & FromUserRoles & " AND UPPER(PerfilDaAplicacao.Nome) = UPPER(@r) ORDER BY 1", "app", _appName, "r", roleName))
        End Function

        Public Overrides Function FindUsersInRole(roleName As String, usernameToMatch As String) As String()
            ' The username pattern goes to LIKE as given, case-sensitively, while the role name
            ' matches ignoring case.
            Return Names(Db.Q(_connName, "SELECT DISTINCT Utilizador.Username" & FromUserRoles & " AND UPPER(PerfilDaAplicacao.Nome) = UPPER(@r) AND Utilizador.Username LIKE @u ORDER BY 1",
                              "app", _appName, "r", roleName, "u", usernameToMatch))
        End Function

        Public Overrides Function GetAllRoles() As String()
            Return Names(Db.Q(_connName, "SELECT PerfilDaAplicacao.Nome" & FromRoles & " ORDER BY 1", "app", _appName))
        End Function

        Public Overrides Function RoleExists(roleName As String) As Boolean
            ' Loads every role of the application and compares names ignoring case.
            Return GetAllRoles().Any(Function(r) String.Equals(r, roleName, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' Returns the id of the Aplicacao whose name matches _appName, ignoring case, and inserts
        ''' that row when it is missing. So any method that calls this can create the application
        ''' row. Q runs the INSERT because RETURNING yields a row holding the new key.
        ''' </summary>
        Private Function AppId() As Integer
            Dim dt = Db.Q(_connName, "SELECT PK_Aplicacao FROM Aplicacao WHERE UPPER(Nome) = UPPER(@app)", "app", _appName)
            If dt.Rows.Count > 0 Then Return CInt(dt.Rows(0)(0))
            Return CInt(Db.Q(_connName, "INSERT INTO Aplicacao (Nome) VALUES (@app) RETURNING PK_Aplicacao", "app", _appName).Rows(0)(0))
        End Function

        Public Overrides Sub CreateRole(roleName As String)
            ' An existing role, in any case, makes this a no-op rather than an error.
            If RoleExists(roleName) Then Return
            Db.X(_connName, "INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES (@r, @a)", "r", roleName, "a", AppId())
        End Sub

        Public Overrides Function DeleteRole(roleName As String, throwOnPopulatedRole As Boolean) As Boolean
            ' The id is resolved before the populated check, so even a throwing call may have
            ' created the application row.
            Dim a = AppId()
            If throwOnPopulatedRole AndAlso GetUsersInRole(roleName).Length > 0 Then
                Throw New Configuration.Provider.ProviderException("The role '" & roleName & "' has users.")
            End If
            ' Links are deleted before the role they point at, and only for this application's
            ' profile.
            Db.X(_connName, "DELETE FROM UtilizadorNoPerfil WHERE FK_PerfilDaAplicacao IN (SELECT PK_PerfilDaAplicacao FROM PerfilDaAplicacao WHERE UPPER(Nome) = UPPER(@r) AND FK_Aplicacao = @a)", "r", roleName, "a", a)
            ' True when at least one profile row was deleted.
            Return Db.X(_connName, "DELETE FROM PerfilDaAplicacao WHERE UPPER(Nome) = UPPER(@r) AND FK_Aplicacao = @a", "r", roleName, "a", a) > 0
        End Function

        Public Overrides Sub AddUsersToRoles(usernames() As String, roleNames() As String)
            ' The application id is looked up once and reused for every pair.
            Dim a = AppId()
            For Each u In usernames
                For Each r In roleNames
                    ' Runs one INSERT…SELECT per pair, e.g. 2 users × 3 roles gives 6 statements.
                    ' An unknown user or role selects no row and inserts nothing. NOT EXISTS skips
                    ' links already present, so repeating a call adds no duplicates.
                    Db.X(_connName, "INSERT INTO UtilizadorNoPerfil (FK_Utilizador, FK_PerfilDaAplicacao) " &
                         "SELECT Utilizador.PK_Utilizador, PerfilDaAplicacao.PK_PerfilDaAplicacao FROM Utilizador, PerfilDaAplicacao " &
                         "WHERE UPPER(Utilizador.Username) = UPPER(@u) AND UPPER(PerfilDaAplicacao.Nome) = UPPER(@r) AND PerfilDaAplicacao.FK_Aplicacao = @a " &
                         "AND NOT EXISTS (SELECT 1 FROM UtilizadorNoPerfil x WHERE x.FK_Utilizador = Utilizador.PK_Utilizador AND x.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao)",
                         "u", u, "r", r, "a", a)
                Next
            Next
        End Sub

        Public Overrides Sub RemoveUsersFromRoles(usernames() As String, roleNames() As String)
            Dim a = AppId()
            For Each u In usernames
                For Each r In roleNames
                    ' One DELETE per pair. Names that match nothing, or links that are absent,
                    ' delete no rows and raise no error.
                    Db.X(_connName, "DELETE FROM UtilizadorNoPerfil WHERE FK_Utilizador IN (SELECT PK_Utilizador FROM Utilizador WHERE UPPER(Username) = UPPER(@u)) " &
                         "AND FK_PerfilDaAplicacao IN (SELECT PK_PerfilDaAplicacao FROM PerfilDaAplicacao WHERE UPPER(Nome) = UPPER(@r) AND FK_Aplicacao = @a)",
                         "u", u, "r", r, "a", a)
                Next
            Next
        End Sub

    End Class

End Namespace
