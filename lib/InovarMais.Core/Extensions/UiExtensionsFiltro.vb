Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Partial Public Module UiExtensions

        ''' <summary>Sets the column to the value in the rows of the table that match the filter (a DataTable.Select expression).</summary>
        <Extension>
        Public Sub SetValue(ByVal dt As DataTable, ByVal column As String, ByVal value As Object, ByVal filter As String)
            For Each r As DataRow In dt.Select(filter)
                r(column) = If(value, DBNull.Value)
            Next
        End Sub

    End Module

End Namespace
