''' <summary>
''' Keeps EB020 values in the ASP.NET session through a private shared key accessor. Reading
''' Requerimento before anything has set it returns a default text.
''' </summary>
Public Class EB020Session

    Private Shared Property SessionGet(key As String) As Object
        Get
            Return System.Web.HttpContext.Current.Session(key)
        End Get
        Set(ByVal value As Object)
            System.Web.HttpContext.Current.Session(key) = value
        End Set
    End Property

    Public Shared Property Requerimento As String
        Get
            ' A missing key yields the default. A stored value is converted with CStr.
            If (SessionGet("current_Session_EB020_Requerimento") Is Nothing) Then
                Return "anulação da matricula"
            End If
            Return CStr(SessionGet("current_Session_EB020_Requerimento"))
        End Get
        Set(value As String)
            SessionGet("current_Session_EB020_Requerimento") = value
        End Set
    End Property

End Class
