Imports System.Runtime.CompilerServices
Imports InovarMais.Core.Extensions.Data

Namespace InovarMais.Core.Extensions

    Public Module ColecoesExtensoes

        ''' <summary>Whether the collection holds any of the values given.</summary>
        <Extension>
        Public Function Contains(Of T)(ByVal source As IEnumerable(Of T), ByVal ParamArray values As T()) As Boolean
            If source Is Nothing OrElse values Is Nothing Then Return False
            Return values.Any(Function(v) source.Contains(v))
        End Function

    End Module

End Namespace

Namespace MyCode

    ''' <summary>Helpers the reports use to read the rows of their data.</summary>
    Public Module MetodosExtensao

        ''' <summary>The row's value in the column as T; the fallback when the column is missing, DBNull or does not convert.</summary>
        <Extension>
        Public Function TryGetValue(Of T)(ByVal row As DataRow, ByVal column As String, ByVal fallback As T) As T
            Return row.[Try](Of T)(column, fallback)
        End Function

    End Module

End Namespace
