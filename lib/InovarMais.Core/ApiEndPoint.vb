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

        ''' <summary>The end points the settings file names, one per application name it holds.</summary>
        Public Function [Get]() As List(Of Item)
            Dim result As New List(Of Item)
            For Each name As String In [Enum].GetNames(GetType(AppItem))
                Dim url As String = ConfigurationManager.AppSettings("ApiEndPoint." & name)
                If url IsNot Nothing Then result.Add(New Item With {.App = DirectCast([Enum].Parse(GetType(AppItem), name), AppItem), .URL = url})
            Next
            Return result
        End Function

        ''' <summary>The address the settings file names for the application (under any of its names); "" when it names none.</summary>
        Public Function [Get](ByVal app As AppItem) As String
            Dim found = [Get]().FirstOrDefault(Function(i) i.App = app)
            Return If(found Is Nothing, "", found.URL)
        End Function

    End Class

End Namespace
