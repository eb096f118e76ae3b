Namespace InovarMais.Core.UI

    Public Module DataTableStructure

        ''' <summary>Gives the table the columns Key (Integer) and Value (String).</summary>
        Public Sub SetStructure(ByVal dt As DataTable)
            dt.Columns.Add("Key", GetType(Integer))
            dt.Columns.Add("Value", GetType(String))
        End Sub

    End Module

End Namespace
