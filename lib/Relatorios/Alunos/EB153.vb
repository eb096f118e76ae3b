' Layout Relatorios.Alunos.EB153: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB153
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB153"
            DocumentName = "EB153"
        End Sub

        ''' <summary>
        ''' Sets the names via the parameterless constructor, then passes the Construtor to
        ''' Conteudo.Recebe under the one-letter key "d".
        ''' </summary>
        Public Sub New(d As Global.Relatorios.Alunos.EB153.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "d", d)
        End Sub

        ''' <summary>
        ''' The key string "pautação" is separate from the parameter name and contains accented
        ''' letters, so it has to be kept character for character when edited.
        ''' </summary>
        Public Sub AddSource(pautação As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "pautação", pautação)
        End Sub

        ''' <summary>
        ''' UsaDescricaoUFCD is the only Boolean here and starts as False; the other non-string
        ''' fields are Object.
        ''' </summary>
        Public Class Construtor

            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property CargoDireccao As String
            Public Property CursoEcoFinanciado As Object
            Public Property DataProfessor As String
            Public Property IDRelatorio As String
            Public Property NomeDisciplina As Object
            Public Property NomeModulo As Object
            Public Property Turma As Object
            Public Property UsaDescricaoUFCD As Boolean
        End Class
    End Class

End Namespace
