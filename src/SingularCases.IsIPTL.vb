Namespace Vars
    Partial Public Class SingularCases
        ''' <summary>
        ''' Delegates to the manager that GetManager returns for the NIF.
        ''' </summary>
        Public Shared Function IsIPTL(ByVal nif As String) As Boolean
            Return GetManager(nif).IsIPTL()
        End Function
    End Class
End Namespace
