' Layout Relatorios.Alunos.EB205_PlanoTurma: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Defines the Telerik report "EB205_PlanoTurma", with a nested Construtor holding the
    ''' class-level header values. The one-argument constructor fixes the names first, then passes
    ''' the Construtor to Conteudo.Recebe under "dadosEB205".
    ''' </summary>
    Public Class EB205_PlanoTurma
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB205_PlanoTurma"
            DocumentName = "EB205_PlanoTurma"
        End Sub

        Public Sub New(dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
        End Sub

    ''' <summary>
    ''' Nested inside EB205_PlanoTurma despite its indentation, so its full name is
    ''' EB205_PlanoTurma.Construtor, the type the constructor takes.
    ''' </summary>
    Public Class Construtor

        Public Property AnoLetivo As String
        Public Property DiretorTurma As Object
        Public Property MencaoDT As String
        Public Property NomeDaEscola As Object
        Public Property NomeDaTurma As Object
    End Class
    End Class

End Namespace
