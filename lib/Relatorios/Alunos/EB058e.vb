' Layout Relatorios.Alunos.EB058e: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report for layout EB058e: the constructor passes a Construtor to Conteudo.Recebe under the
    ''' key valor1, and AddSource passes an untyped tabela to Conteudo.AcrescentaDados.
    ''' </summary>
    Public Class EB058e
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB058e"
            DocumentName = "EB058e"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.EB058e.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub AddSource(tabela As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "tabela", tabela)
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property Ciclo As String
            Public Property CursoEcoFinanciado As Object
            Public Property DiretorTurma As String
            Public Property Escola As Object
            Public Property IDRelatorio As String
            ''' <summary>
            ''' MostraEMR and MostraPLNM are the only properties added to those of EB058's
            ''' Construtor, and both read False when unset.
            ''' </summary>
            Public Property MostraEMR As Boolean
            Public Property MostraPLNM As Boolean
            Public Property TituloDocente As Object
            Public Property Turma As Object
        End Class
    End Class

End Namespace
