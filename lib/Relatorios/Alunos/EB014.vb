' Layout family Relatorios.Alunos.EB014: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB014

    ''' <summary>
    ''' EB014 has no data constructor, so this Formula reaches the report only through SetToReport.
    ''' </summary>
    Public Class Formula

        Public Property Ano As String
        Public Property AnoLetivo As String
        Public Property Avaliacoes As Object
        Public Property Concelho As String
        Public Property DataNascimento As String
        Public Property Freguesia As String
        Public Property IDRelatorio As String
        ''' <summary>
        ''' Injustificadas and TotalFaltas are separate Integers that both default to 0. Nothing
        ''' here keeps Injustificadas at or below TotalFaltas.
        ''' </summary>
        Public Property Injustificadas As Integer
        Public Property Legenda As String
        Public Property NomeAluno As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumBI As String
        Public Property NumOrdem As String
        Public Property NumProcesso As Integer
        Public Property NumTelefone As String
        Public Property Observacoes As String
        Public Property PertencePrimeiroCiclo As Boolean
        Public Property TotalFaltas As Integer
        Public Property Transferencia As String
        Public Property Transita As Object
        Public Property Turma As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB014"
            DocumentName = "EB014"
        End Sub

        ''' <summary>
        ''' Passes the report and data1 to Conteudo.Recebe under the key "data1".
        ''' </summary>
        Public Sub SetToReport(data1 As Global.Relatorios.Alunos.EB014.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "data1", data1)
        End Sub
    End Class

End Namespace
