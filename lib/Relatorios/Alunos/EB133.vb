' Layout family Relatorios.Alunos.EB133: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB133

    ''' <summary>
    ''' Numero and Processo are Integer and default to 0; Nome and Resultado default to Nothing.
    ''' </summary>
    Public Class Formula
        Public Property Numero As Integer
        Public Property Processo As Integer
        Public Property Nome As String
        Public Property Resultado As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB133"
            DocumentName = "EB133"
        End Sub

        ''' <summary>
        ''' Sends formulas, texto and nomeTurma to Recebe in that order, each keyed by its parameter
        ''' name; only texto is typed as String.
        ''' </summary>
        Public Sub SetToReport(formulas As Object, texto As String, nomeTurma As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "formulas", formulas)
            Global.Relatorios.Conteudo.Recebe(Me, "texto", texto)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeTurma", nomeTurma)
        End Sub
    End Class

End Namespace
