' Query entry points of the DAL namespaces: each starts a SubSonic query on its own database.
Imports SubSonic

Namespace InovarDal.DALIDENT
    ''' <summary>
    ''' Its provider name "Identificacao" equals DalSql.Ident and is read by
    ''' SubsonicProviderHelpers.Ident, so these queries and the factories' plain SQL use one
    ''' database.
    ''' </summary>
    Public NotInheritable Class DB
        Public Const ProviderName As String = "Identificacao"
        ''' <summary>
        ''' Each overload returns a new Select bound to this provider, passing through the column
        ''' names or aggregates.
        ''' </summary>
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

Namespace InovarDal.DALENSINOBASICO
    ''' <summary>
    ''' Identical to the DALIDENT version except that it binds queries to the "Regulares" provider.
    ''' </summary>
    Public NotInheritable Class DB
        Public Const ProviderName As String = "Regulares"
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
