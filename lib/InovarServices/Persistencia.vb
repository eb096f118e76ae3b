Imports Newtonsoft.Json

Namespace InovarServices

    ''' <summary>Models kept as JSON under a key, in table modelopersistido.</summary>
    Public NotInheritable Class NewModelPersistence
        Private Sub New()
        End Sub

        ''' <summary>The model saved under the key, or Nothing when there is none.</summary>
        Public Shared Function DeSerializeModel(Of T)(chave As String) As T
            Dim o = Db.S("SELECT modelo FROM modelopersistido WHERE chave = @c", "c", chave)
            If o Is Nothing OrElse String.IsNullOrWhiteSpace(CStr(o)) Then Return Nothing
            Return JsonConvert.DeserializeObject(Of T)(CStr(o))
        End Function

        Public Shared Sub SerializeModel(Of T)(modelo As T, chave As String)
            Dim json = JsonConvert.SerializeObject(modelo)
            If Db.X("UPDATE modelopersistido SET modelo = @m WHERE chave = @c", "m", json, "c", chave) = 0 Then
                Db.X("INSERT INTO modelopersistido (chave, modelo) VALUES (@c, @m)", "c", chave, "m", json)
            End If
        End Sub
    End Class

    ''' <summary>The program's users, through the membership provider of the settings file.</summary>
    Public NotInheritable Class InovarMembership
        Private Sub New()
        End Sub

        Public Shared Function GetUser(username As String) As System.Web.Security.MembershipUser
            Return System.Web.Security.Membership.GetUser(username, False)
        End Function

        Public Shared Function GetUser(idUtilizador As Integer) As System.Web.Security.MembershipUser
            Return System.Web.Security.Membership.GetUser(CObj(idUtilizador), False)
        End Function

        ''' <summary>Deletes the user of the key, with its profile and roles; False when there is no such user.</summary>
        Public Shared Function DeleteUser(idUtilizador As Integer) As Boolean
            Dim u = GetUser(idUtilizador)
            If u Is Nothing Then Return False
            Return System.Web.Security.Membership.DeleteUser(u.UserName, True)
        End Function
    End Class

End Namespace

Namespace InovarServices.AtividadesNaoLetivas

    ''' <summary>An absence of a student from a non-teaching activity.</summary>
    Partial Public Class Falta
        Public Property Id As Integer
        Public Property IdAluno As Integer
        Public Property IdMatricula As Integer
        Public Property IdAtividade As Integer
        Public Property Data As Date
        Public Property Justificada As Boolean
    End Class

    ''' <summary>A presence of a student in a non-teaching activity.</summary>
    Partial Public Class Presenca
        Public Property Id As Integer
        Public Property IdAluno As Integer
        Public Property IdMatricula As Integer
        Public Property IdAtividade As Integer
        Public Property Data As Date
    End Class

End Namespace
