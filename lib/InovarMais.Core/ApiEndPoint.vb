Imports System.Configuration
Imports InovarMais.Core.Shared

Namespace InovarMais.Core

    ''' <summary>
    ''' The web addresses of the program's other applications. Each is set in the settings file as
    ''' the appSettings key "ApiEndPoint.&lt;application&gt;" (e.g. "ApiEndPoint.EstagiosProfissional").
    ''' </summary>
    Public Class ApiEndPoint

        Public Class Item
            Public Property App As AppItem
            Public Property URL As String
        End Class

        ''' <summary>The end points the settings file names, one per application.</summary>
        Public Function [Get]() As List(Of Item)
            Dim result As New List(Of Item)
            For Each app As AppItem In [Enum].GetValues(GetType(AppItem)).Cast(Of AppItem)().Distinct()
                Dim url As String = ConfigurationManager.AppSettings("ApiEndPoint." & app.ToString())
                If url IsNot Nothing Then result.Add(New Item With {.App = app, .URL = url})
            Next
            Return result
        End Function

    End Class

End Namespace
