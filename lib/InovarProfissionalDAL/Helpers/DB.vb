' Query entry point of the professional courses' DAL: starts a SubSonic query on its database.
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    Public NotInheritable Class DB
        Public Const ProviderName As String = "Profissional"
        Public Shared Function [Select]() As SubSonic.Select
            Return New SubSonic.Select(ProviderName)
        End Function
        Public Shared Function [Select](ParamArray columns As String()) As SubSonic.Select
            Return New SubSonic.Select(ProviderName, columns)
        End Function
        Public Shared Function [Select](ParamArray aggregates As Aggregate()) As SubSonic.Select
            Return New SubSonic.Select(ProviderName, aggregates)
        End Function
    End Class
End Namespace
