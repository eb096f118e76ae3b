Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Partial Public Module UiExtensions

        ''' <summary>True when the value is one of the values of the list the call is made on.</summary>
        <Extension>
        Public Function IsIn(Of T)(ByVal values() As T, ByVal value As T) As Boolean
            Return values IsNot Nothing AndAlso values.Contains(value)
        End Function

    End Module

End Namespace

Namespace InovarMais.Core.Extensions

    Partial Public Module UiExtensions

        ''' <summary>A number rounded to the given decimal places, halves away from zero.</summary>
        <Extension>
        Public Function Arredondar(ByVal value As Double, ByVal casas As Integer) As Double
            Return Math.Round(value, casas, MidpointRounding.AwayFromZero)
        End Function

    End Module

End Namespace

Namespace InovarMais.Core.Extensions.Collections

    Public Module ListDataTables

        ''' <summary>A table with one column per public property of T and one row per item.</summary>
        <Extension>
        Public Function ToDataTable(Of T)(ByVal itens As IEnumerable(Of T)) As DataTable
            Dim dt As New DataTable(GetType(T).Name)
            Dim props = GetType(T).GetProperties().Where(Function(p) p.CanRead AndAlso p.GetIndexParameters().Length = 0).ToList()
            For Each p In props
                Dim tipo = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                dt.Columns.Add(p.Name, If(tipo.IsPrimitive OrElse tipo Is GetType(String) OrElse tipo Is GetType(Date) OrElse tipo Is GetType(Decimal), tipo, GetType(Object)))
            Next
            If itens IsNot Nothing Then
                For Each item In itens
                    Dim r = dt.NewRow()
                    For Each p In props
                        r(p.Name) = If(p.GetValue(item), DBNull.Value)
                    Next
                    dt.Rows.Add(r)
                Next
            End If
            Return dt
        End Function

    End Module

End Namespace
