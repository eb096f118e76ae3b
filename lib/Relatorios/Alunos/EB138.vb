' Layout family Relatorios.Alunos.EB138: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB138

    ''' <summary>
    ''' Header values given once through the constructor; all three are String.
    ''' </summary>
    Public Class Construtor

        Public Property Data As String
        Public Property IDRelatorio As String
        Public Property Periodo As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB138"
            DocumentName = "EB138"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.EB138.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Rows go to AcrescentaDados under "dtxx"; dtxx is Object, so any value compiles, and this
        ''' report has no SetToReport.
        ''' </summary>
        Public Sub AddSource(dtxx As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dtxx", dtxx)
        End Sub
    End Class

End Namespace
