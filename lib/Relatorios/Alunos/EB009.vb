' Layout Relatorios.Alunos.EB009: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB009
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB009"
            DocumentName = "EB009"
        End Sub

        ''' <summary>
        ''' Me.New() runs first, so the report names are set before Conteudo.Recebe gets valor1.
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB009.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub AddSource(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' The EB009b and EB009c constructors also take this type, so all three layouts share one
        ''' header shape. Escola, ProfessorTitular and Turma are Object.
        ''' </summary>
        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property Escola As Object
            Public Property IDRelatorio As String
            Public Property ProfessorTitular As Object
            Public Property Turma As Object
        End Class

        ''' <summary>
        ''' Has no members.
        ''' </summary>
        Public Class Formula
        End Class
    End Class

End Namespace
