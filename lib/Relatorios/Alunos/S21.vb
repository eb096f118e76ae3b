' Layout family Relatorios.Alunos.S21: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.S21

    ''' <summary>
    ''' Describes one grade listing for the S21 report. Formula carries the school year, course,
    ''' subject, school and class, plus one AlunoNota row per pupil with three nota values and a
    ''' Proposta. Relatorio.SetToReport passes the filled Formula to Relatorios.Conteudo.Recebe
    ''' under the key "frm".
    ''' </summary>
    Public Class Formula

        Public Property AnoLetivo As String
        Public Property Curso As Object
        Public Property Discplina As String
        Public Property Escola As Object
        ''' <summary>
        ''' Starts as an empty list, so callers can add rows straight away without creating the list
        ''' first.
        ''' </summary>
        Public Property Notas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.S21.Formula.AlunoNota) = New System.Collections.Generic.List(Of Global.Relatorios.Alunos.S21.Formula.AlunoNota)
        Public Property Turma As Object

        Public Class AlunoNota

            Public Property Nome As Object
            Public Property nota_10 As Object
            Public Property nota_11 As Object
            Public Property nota_12 As Object
            Public Property Numero As Object
            Public Property Proposta As String
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "S21"
            DocumentName = "S21"
        End Sub

        Public Sub SetToReport(frm As Global.Relatorios.Alunos.S21.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "frm", frm)
        End Sub
    End Class

End Namespace
