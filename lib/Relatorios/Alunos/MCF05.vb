' Layout Relatorios.Alunos.MCF05: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class MCF05
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "MCF05"
            DocumentName = "MCF05"
        End Sub

        ''' <summary>
        ''' Passes the Construtor under the key "valor1", separate from the rows that AddSource
        ''' passes under "res".
        ''' </summary>
        Public Sub AddConstrutor(valor1 As Global.Relatorios.Alunos.MCF05.Construtor)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Takes an IOrderedEnumerable, so callers must pass the result of OrderBy or ThenBy; a
        ''' plain List does not convert to this type. Because LINQ sequences are lazy, the query
        ''' runs only when the sequence is read, and reading it again runs it again.
        ''' </summary>
        Public Sub AddSource(res As System.Linq.IOrderedEnumerable(Of Global.Relatorios.Alunos.MCF05.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "res", res)
        End Sub

        Public Class Construtor

            Public Property Datas As String
            Public Property IDRelatorio As String
        End Class

        Public Class Formula

            Public Property AnoLetivo As String
            Public Property Cargo As Object
            Public Property Horas As String
            ''' <summary>
            ''' NIF is Integer, so an unset value reads 0.
            ''' </summary>
            Public Property NIF As Integer
            Public Property Nome As String
            Public Property Tempos As String
            Public Property Turma As String
        End Class
    End Class

End Namespace
