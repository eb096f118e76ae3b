' Layout Relatorios.Alunos.EB078: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report class for the EB078 layout.
    ''' </summary>
    Public Class EB078
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB078"
            DocumentName = "EB078"
        End Sub

        ''' <summary>
        ''' The Construtor goes to Recebe under "valor1".
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB078.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Takes an untyped Object and passes it to Recebe under "forms".
        ''' </summary>
        Public Sub SetToReport(forms As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "forms", forms)
        End Sub

        ''' <summary>
        ''' Three text fields, each Nothing until a caller sets it.
        ''' </summary>
        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
            Public Property Titulo As String
        End Class
    End Class

End Namespace
