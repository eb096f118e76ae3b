' Layout Relatorios.Alunos.EB143: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB143
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB143"
            DocumentName = "EB143"
        End Sub

        ''' <summary>
        ''' Chains to the parameterless constructor first, so Name and DocumentName are already set
        ''' when Conteudo.Recebe is handed the report. Each value then goes in under a key spelled
        ''' like its parameter; renaming the parameter leaves the key string unchanged.
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB143.Construtor, listaDeSemestres As System.Collections.Generic.List(Of String))
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "listaDeSemestres", listaDeSemestres)
        End Sub

        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property Disciplina As String
            Public Property IDRelatorio As String
            Public Property Turma As String
        End Class
    End Class

End Namespace
