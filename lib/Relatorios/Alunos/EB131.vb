' Layout family Relatorios.Alunos.EB131: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB131

    Public Class Formula

        Public Property Cargo_RepresentanteEscola As String
        ''' <summary>
        ''' Clausulas is the only Object member; the rest are String, so values such as Data must
        ''' arrive already formatted.
        ''' </summary>
        Public Property Clausulas As Object
        Public Property Cod_PostalEscola As String
        Public Property Data As String
        Public Property Localidade As String
        Public Property MoradaEscola As String
        Public Property NomeEscola As String
        Public Property PrimeiroOutorgante As String
        Public Property RepresentanteEscola As String
        Public Property SegundoOutorgante As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB131"
            DocumentName = "EB131"
        End Sub

        ''' <summary>
        ''' Passes two values to Recebe in order, formula then toImage, each under its parameter
        ''' name; the image travels beside the Formula rather than inside it.
        ''' </summary>
        Public Sub SetToReport(formula As Global.Relatorios.Alunos.EB131.Formula, toImage As System.Drawing.Image)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
            Global.Relatorios.Conteudo.Recebe(Me, "toImage", toImage)
        End Sub
    End Class

End Namespace
