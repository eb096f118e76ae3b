' Layout Relatorios.Alunos.EB058F: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report for layout EB058F: the constructor passes its own Construtor to Conteudo.Recebe, and
    ''' AddSource passes an untyped value to Conteudo.AcrescentaDados, both under the key valor1.
    ''' </summary>
    Public Class EB058F
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB058F"
            DocumentName = "EB058F"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.EB058F.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub AddSource(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' It has the same property names as EB058's Construtor, but uses Boolean and String types
        ''' in place of Object, so the two are not interchangeable.
        ''' </summary>
        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property Ciclo As String
            Public Property CursoEcoFinanciado As Boolean
            Public Property DiretorTurma As String
            Public Property Escola As String
            Public Property IDRelatorio As String
            Public Property TituloDocente As String
            Public Property Turma As String
        End Class
    End Class

End Namespace
