' Layout family Relatorios.Alunos.EB212: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB212

    Public Class Formula

        Public Property Data As String
        Public Property Localidade As String
        Public Property Regulamentos As Object

        Public Class Dados
        End Class
    End Class

    ''' <summary>
    ''' SetToReport is the only way in: it passes the Formula under "formula" and the image under
    ''' "toImage". The constructor has already set Name and DocumentName to "EB212".
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB212"
            DocumentName = "EB212"
        End Sub

        Public Sub SetToReport(formula As Global.Relatorios.Alunos.EB212.Formula, toImage As System.Drawing.Image)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
            Global.Relatorios.Conteudo.Recebe(Me, "toImage", toImage)
        End Sub
    End Class

End Namespace
