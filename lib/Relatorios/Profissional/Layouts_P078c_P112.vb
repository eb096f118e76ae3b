' Members of the layouts of P078c and P112 that their callers fill.

Namespace Relatorios.Profissional

    Partial Public Class P078c

        Partial Public Class Formula

            ''' <summary>One row of the student's record: a module of a subject with its hours, grade, date and year.</summary>
            Partial Public Class RegistoIndividualPercursoEscolar
                Public Property Disciplina As String
                Public Property Modulo As String
                Public Property Horas As Double
                Public Property Classificacao As String
                Public Property Data As String
                Public Property Ano As String
                Public Property AnoLectivo As String
            End Class

        End Class

    End Class

End Namespace

Namespace Relatorios.Profissional.P112

    Partial Public Class Relatorio

        ''' <summary>The data of the report with its counts read as T (Double for hours, Integer for lessons), kept as the report's data source.</summary>
        Public Sub SetToReport(Of T)(dT As System.Data.DataTable)
            Dim tabela = dT.Clone()
            For Each c As System.Data.DataColumn In tabela.Columns
                If c.DataType Is GetType(Double) OrElse c.DataType Is GetType(Integer) OrElse c.DataType Is GetType(Decimal) Then c.DataType = GetType(T)
            Next
            For Each r As System.Data.DataRow In dT.Rows
                Dim n = tabela.NewRow()
                For Each c As System.Data.DataColumn In dT.Columns
                    Dim v = r(c)
                    If Not IsDBNull(v) AndAlso tabela.Columns(c.ColumnName).DataType IsNot c.DataType Then v = Convert.ChangeType(v, GetType(T))
                    n(c.ColumnName) = v
                Next
                tabela.Rows.Add(n)
            Next
            SetToReport(tabela)
        End Sub

    End Class

End Namespace
