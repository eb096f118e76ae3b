' Layout family Relatorios.Alunos.EB192: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB192

    ''' <summary>
    ''' Defines the Telerik report "EB192", with a nested Formula row. SetToReport passes an ordered
    ''' sequence of those rows to Conteudo.Recebe under "valor1".
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB192"
            DocumentName = "EB192"
        End Sub

        ''' <summary>
        ''' IOrderedEnumerable only accepts the result of an OrderBy-style query. A plain List does
        ''' not fit, and the query's ordering is what is handed on.
        ''' </summary>
        Public Sub SetToReport(valor1 As System.Linq.IOrderedEnumerable(Of Global.Relatorios.Alunos.EB192.Relatorio.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Class Formula

            Public Property AnoLetivo As String
            Public Property Foto As Object
            Public Property Nome As String
            Public Property Numero As String
            Public Property Turma As String
        End Class
    End Class

End Namespace
