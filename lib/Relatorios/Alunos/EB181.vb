' Layout family Relatorios.Alunos.EB181: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB181

    ''' <summary>
    ''' Formula holds one printed row, with two student slots side by side (Foto1/2, NomeAluno1/2,
    ''' NumAluno1/2) and fields that both slots share. Relatorio fixes Name and DocumentName to
    ''' "EB181". AddRows passes the list of Formula rows to Conteudo.AcrescentaDados under "lista".
    ''' </summary>
    Public Class Formula

        Public Property AnoLetivo As String
        Public Property Foto1 As Object
        Public Property Foto2 As Object
        ''' <summary>
        ''' Unlike the Object-typed photo slots, the school image must already be a
        ''' System.Drawing.Image.
        ''' </summary>
        Public Property ImagemEscola As System.Drawing.Image
        Public Property NomeAluno1 As Object
        Public Property NomeAluno2 As Object
        Public Property NumAluno1 As Object
        Public Property NumAluno2 As Object
        Public Property ServicosAdministrativos As String
        Public Property Turma As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB181"
            DocumentName = "EB181"
        End Sub

        Public Sub AddRows(lista As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB181.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "lista", lista)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
