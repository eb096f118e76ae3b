Imports System.Collections.Specialized
Imports System.Web.Security

Namespace MembershipRolesProfiles

    ''' <summary>
    ''' Membership over the table Utilizador (PK_Utilizador is the user's ProviderUserKey).
    ''' Settings: connectionStringName (default "Utilizadores"), applicationName.
    ''' </summary>
    Public Class InovarMembershipProvider
        Inherits MembershipProvider

        ''' <summary>
        ''' Connection-string name passed to every Db call. Initialize may replace it.
        ''' </summary>
        Private _connName As String = Db.ConnectionStringName
        ''' <summary>
        ''' Default application name, reported through ApplicationName. No query in this class reads
        ''' it.
        ''' </summary>
        Private _appName As String = "INOVARALUNOS"

        ''' <summary>
        ''' ProviderBase.Initialize rejects a null or empty name, hence the default. The two custom
        ''' keys are read and then removed, so the base sees only the remaining settings.
        ''' </summary>
        Public Overrides Sub Initialize(name As String, config As NameValueCollection)
            If String.IsNullOrEmpty(name) Then name = "InovarMembershipProvider"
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

        ''' <summary>
        ''' Column list that Users selects and ToUser reads by name. Both must change together.
        ''' </summary>
        Private Const Cols As String = "PK_Utilizador, Username, Email, Comentario, Activo, DataCriacao, UltimoLogin"

        ''' <summary>
        ''' Builds the framework MembershipUser. The key is the integer PK_Utilizador. Password
        ''' question is Nothing and lockout is False. A NULL date becomes Date.MinValue, UltimoLogin
        ''' serves as both last login and last activity, and DataCriacao doubles as last password
        ''' change.
        ''' </summary>
        Private Function ToUser(r As DataRow) As MembershipUser
            ' NULL dates become Date.MinValue, because CDate cannot convert DBNull.
            Dim created = If(TypeOf r("DataCriacao") Is DBNull, Date.MinValue, CDate(r("DataCriacao")))
            Dim lastLogin = If(TypeOf r("UltimoLogin") Is DBNull, Date.MinValue, CDate(r("UltimoLogin")))
            ' A NULL Activo counts as not approved.
            Return New MembershipUser(Name, CStr(r("Username")), CInt(r("PK_Utilizador")),
                                      If(TypeOf r("Email") Is DBNull, Nothing, CStr(r("Email"))), Nothing,
                                      If(TypeOf r("Comentario") Is DBNull, Nothing, CStr(r("Comentario"))),
                                      Not (TypeOf r("Activo") Is DBNull) AndAlso CBool(r("Activo")), False,
                                      created, lastLogin, lastLogin, created, Date.MinValue)
        End Function

        ''' <summary>
        ''' The where fragment is spliced into the SQL text, while its values travel as pars.
        ''' Ordering by Username keeps the paging in Page stable between calls.
        ''' </summary>
        Private Function Users(where As String, ParamArray pars As Object()) As List(Of MembershipUser)
            Dim dt = Db.Q(_connName, "SELECT " & Cols & " FROM Utilizador" & If(String.IsNullOrEmpty(where), "", " WHERE " & where) & " ORDER BY Username", pars)
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) ToUser(r)).ToList()
        End Function

        Public Overloads Overrides Function GetUser(username As String, userIsOnline As Boolean) As MembershipUser
            ' UPPER on both sides makes the match case-insensitive, so "Ana" finds "ANA".
            ' userIsOnline is not used; only ValidateUser updates UltimoLogin.
            Return Users("UPPER(Username) = UPPER(@u)", "u", username).FirstOrDefault()
        End Function

        Public Overloads Overrides Function GetUser(providerUserKey As Object, userIsOnline As Boolean) As MembershipUser
            ' The key goes through CInt, matching the integer key ToUser hands out.
            Return Users("PK_Utilizador = @k", "k", CInt(providerUserKey)).FirstOrDefault()
        End Function

        Public Overrides Function GetUserNameByEmail(email As String) As String
            ' Case-insensitive email match. If several users share an email, the one first by
            ' Username wins.
            Dim u = Users("UPPER(Email) = UPPER(@e)", "e", email).FirstOrDefault()
            Return If(u Is Nothing, Nothing, u.UserName)
        End Function

        ''' <summary>
        ''' Loads the whole matching list and slices it in memory, while totalRecords always gets
        ''' the full count. Example: 23 users, pageIndex 2, pageSize 10 skips 20, takes 3, and
        ''' reports 23. An index past the end returns an empty collection.
        ''' </summary>
        Private Shared Function Page(list As List(Of MembershipUser), pageIndex As Integer, pageSize As Integer, ByRef totalRecords As Integer) As MembershipUserCollection
            totalRecords = list.Count
            Dim result As New MembershipUserCollection()
            For Each u In list.Skip(pageIndex * pageSize).Take(pageSize)
                result.Add(u)
            Next
            Return result
        End Function

        Public Overrides Function GetAllUsers(pageIndex As Integer, pageSize As Integer, ByRef totalRecords As Integer) As MembershipUserCollection
            Return Page(Users(Nothing), pageIndex, pageSize, totalRecords)
        End Function

        Public Overrides Function FindUsersByName(usernameToMatch As String, pageIndex As Integer, pageSize As Integer, ByRef totalRecords As Integer) As MembershipUserCollection
            ' The pattern is passed to LIKE as given, so the caller supplies % or _ wildcards.
            ' PostgreSQL LIKE is case-sensitive, unlike the UPPER match in GetUser.
            Return Page(Users("Username LIKE @u", "u", usernameToMatch), pageIndex, pageSize, totalRecords)
        End Function

        Public Overrides Function FindUsersByEmail(emailToMatch As String, pageIndex As Integer, pageSize As Integer, ByRef totalRecords As Integer) As MembershipUserCollection
            ' Same as FindUsersByName, with the pattern applied to Email.
            Return Page(Users("Email LIKE @e", "e", emailToMatch), pageIndex, pageSize, totalRecords)
        End Function

        Public Overrides Function GetNumberOfUsersOnline() As Integer
            ' Counts users whose UltimoLogin falls inside the last
            ' Membership.UserIsOnlineTimeWindow minutes. With a 15-minute window at 10:30, logins
            ' after 10:15 count. Only ValidateUser sets UltimoLogin.
            Return CInt(Db.Q(_connName, "SELECT COUNT(*) FROM Utilizador WHERE UltimoLogin > @d", "d", Date.Now.AddMinutes(-Membership.UserIsOnlineTimeWindow)).Rows(0)(0))
        End Function

        ''' <summary>
        ''' SHA-256 over the UTF-8 bytes, Base64-encoded. A null password hashes as the empty
        ''' string. Equal passwords give equal strings, which is what ValidateUser and
        ''' ChangePassword compare.
        ''' </summary>
        Private Shared Function Hash(password As String) As String
            Using sha = Security.Cryptography.SHA256.Create()
                Return Convert.ToBase64String(sha.ComputeHash(Text.Encoding.UTF8.GetBytes(If(password, ""))))
            End Using
        End Function

        Public Overrides Function ValidateUser(username As String, password As String) As Boolean
            ' Reads the stored hash and flags by case-insensitive username. With duplicates
            ' differing only in case, the first row returned is used.
            Dim dt = Db.Q(_connName, "SELECT PK_Utilizador, Password, Activo FROM Utilizador WHERE UPPER(Username) = UPPER(@u)", "u", username)
            If dt.Rows.Count = 0 Then Return False
            Dim r = dt.Rows(0)
            ' An inactive or NULL Activo account fails before the password is checked.
            If TypeOf r("Activo") Is DBNull OrElse Not CBool(r("Activo")) Then Return False
            ' A NULL stored password never matches any input.
            If TypeOf r("Password") Is DBNull OrElse CStr(r("Password")) <> Hash(password) Then Return False
            ' Only a successful login stamps UltimoLogin. This feeds LastLoginDate and
            ' GetNumberOfUsersOnline.
            Db.X(_connName, "UPDATE Utilizador SET UltimoLogin = @d WHERE PK_Utilizador = @k", "d", Date.Now, "k", r("PK_Utilizador"))
            Return True
        End Function

        Public Overrides Function CreateUser(username As String, password As String, email As String, passwordQuestion As String, passwordAnswer As String, isApproved As Boolean, providerUserKey As Object, ByRef status As MembershipCreateStatus) As MembershipUser
            ' The duplicate check goes through GetUser, so it is case-insensitive. On a duplicate,
            ' nothing is inserted and Nothing is returned.
            If GetUser(username, False) IsNot Nothing Then
                status = MembershipCreateStatus.DuplicateUserName
                Return Nothing
            End If
            ' The key is left to the database. providerUserKey and the question and answer are not
            ' written, and isApproved becomes Activo.
            Db.X(_connName, "INSERT INTO Utilizador (Username, Password, Email, Activo, DataCriacao) VALUES (@u, @p, @e, @a, @d)",
                 "u", username, "p", Hash(password), "e", email, "a", isApproved, "d", Date.Now)
            status = MembershipCreateStatus.Success
            ' The row is read back to obtain the generated PK_Utilizador and the stored dates.
            Return GetUser(username, False)
        End Function

        Public Overrides Function DeleteUser(username As String, deleteAllRelatedData As Boolean) As Boolean
            Dim u = GetUser(username, False)
            If u Is Nothing Then Return False
            ' When related data is requested, profile memberships go first so the user row is
            ' deleted after its links.
            If deleteAllRelatedData Then Db.X(_connName, "DELETE FROM UtilizadorNoPerfil WHERE FK_Utilizador = @k", "k", CInt(u.ProviderUserKey))
            ' True only if a Utilizador row was actually removed.
            Return Db.X(_connName, "DELETE FROM Utilizador WHERE PK_Utilizador = @k", "k", CInt(u.ProviderUserKey)) > 0
        End Function

        Public Overrides Sub UpdateUser(user As MembershipUser)
            ' Writes only email, comment and approval. Username, password and dates stay as they
            ' are.
            Db.X(_connName, "UPDATE Utilizador SET Email = @e, Comentario = @c, Activo = @a WHERE PK_Utilizador = @k",
                 "e", user.Email, "c", user.Comment, "a", user.IsApproved, "k", CInt(user.ProviderUserKey))
        End Sub

        Public Overrides Function ChangePassword(username As String, oldPassword As String, newPassword As String) As Boolean
            ' The old password is checked through ValidateUser. That also requires an active
            ' account and, on success, refreshes UltimoLogin before the new hash is written.
            If Not ValidateUser(username, oldPassword) Then Return False
            Return Db.X(_connName, "UPDATE Utilizador SET Password = @p WHERE UPPER(Username) = UPPER(@u)", "p", Hash(newPassword), "u", username) > 0
        End Function

        Public Overrides Function ChangePasswordQuestionAndAnswer(username As String, password As String, newPasswordQuestion As String, newPasswordAnswer As String) As Boolean
            ' Question and answer are not kept, matching RequiresQuestionAndAnswer = False.
            Return False
        End Function

        Public Overrides Function GetPassword(username As String, answer As String) As String
            ' Only hashes are stored, so nothing can be returned. EnablePasswordRetrieval reports
            ' False to match.
            Throw New Configuration.Provider.ProviderException("Passwords are kept as hashes and cannot be read back.")
        End Function

        Public Overrides Function ResetPassword(username As String, answer As String) As String
            ' GeneratePassword(10, 2) yields 10 characters with at least 2 non-alphanumeric. The
            ' plain text is returned to the caller, and only its hash is stored.
            Dim newPassword = Membership.GeneratePassword(10, 2)
            Db.X(_connName, "UPDATE Utilizador SET Password = @p WHERE UPPER(Username) = UPPER(@u)", "p", Hash(newPassword), "u", username)
            Return newPassword
        End Function

        Public Overrides Function UnlockUser(userName As String) As Boolean
            ' Sets Activo, the flag ValidateUser requires. Returns whether any username matched.
            Return Db.X(_connName, "UPDATE Utilizador SET Activo = TRUE WHERE UPPER(Username) = UPPER(@u)", "u", userName) > 0
        End Function

        ''' <summary>
        ''' The policy properties from here on only report settings to callers. The methods above do
        ''' not consult them.
        ''' </summary>
        Public Overrides ReadOnly Property EnablePasswordRetrieval As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property EnablePasswordReset As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property RequiresQuestionAndAnswer As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property MaxInvalidPasswordAttempts As Integer
            Get
                Return 5
            End Get
        End Property
        Public Overrides ReadOnly Property PasswordAttemptWindow As Integer
            Get
                Return 10
            End Get
        End Property
        Public Overrides ReadOnly Property RequiresUniqueEmail As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Hashed matches what Hash and CreateUser store.
        ''' </summary>
        Public Overrides ReadOnly Property PasswordFormat As MembershipPasswordFormat
            Get
                Return MembershipPasswordFormat.Hashed
            End Get
        End Property
        Public Overrides ReadOnly Property MinRequiredPasswordLength As Integer
            Get
                Return 1
            End Get
        End Property
        Public Overrides ReadOnly Property MinRequiredNonAlphanumericCharacters As Integer
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property PasswordStrengthRegularExpression As String
            Get
                Return ""
            End Get
        End Property

    End Class

End Namespace
