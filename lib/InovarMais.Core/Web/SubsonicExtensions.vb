Namespace InovarMais.Core.Web.Extensions

    ''' <summary>Pieces of data-access queries that the screens build.</summary>
    Public Module Subsonic

        ''' <summary>The column as a GROUP BY column of a Select, under the alias.</summary>
        Public Function Group(ByVal column As Global.SubSonic.TableSchema.TableColumn, ByVal [alias] As String) As Global.SubSonic.Aggregate
            Return New Global.SubSonic.Aggregate(column, [alias], Global.SubSonic.AggregateFunction.GroupBy)
        End Function

    End Module

End Namespace
