Imports System.Configuration

Namespace InovarDal.SubSonicHelper.ConnString

    ''' <summary>Connection strings of the DAL's databases, read from the settings file.</summary>
    Public NotInheritable Class SubsonicProviderHelpers

        Private Shared Function Read(name As String) As String
            Dim cs = ConfigurationManager.ConnectionStrings(name)
            If cs Is Nothing OrElse String.IsNullOrEmpty(cs.ConnectionString) Then
                Throw New ConfigurationErrorsException("The settings file has no connection string named '" & name & "'.")
            End If
            Return cs.ConnectionString
        End Function

        ''' <summary>The identification database (students, teachers, timetables).</summary>
        Public Shared ReadOnly Property Ident As String
            Get
                Return Read(DALIDENT.DB.ProviderName)
            End Get
        End Property

        ''' <summary>The users' database (sign-in, roles, user names).</summary>
        Public Shared Function BuildConnectionUtilizadores() As String
            Return Read("Utilizadores")
        End Function

    End Class

End Namespace
