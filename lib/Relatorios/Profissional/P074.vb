' Layout Relatorios.Profissional.P074: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Sets up the Telerik report "P074". The second constructor passes a Construtor and the
    ''' mostrarLivroFolha flag to Conteudo.Recebe, each under its parameter name. AddSource passes a
    ''' DataTable to Conteudo.AcrescentaDados under "dT".
    ''' </summary>
    Public Class P074
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P074"
            DocumentName = "P074"
        End Sub

        Public Sub New(report As Global.Relatorios.Profissional.P074.Construtor, mostrarLivroFolha As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "report", report)
            Global.Relatorios.Conteudo.Recebe(Me, "mostrarLivroFolha", mostrarLivroFolha)
        End Sub

        ''' <summary>
        ''' The key is the string literal "dT", with its capital T, so renaming the parameter leaves
        ''' it unchanged.
        ''' </summary>
        Public Sub AddSource(dT As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dT", dT)
        End Sub

        Public Class Construtor

            Public Property AnoInicioFim As Object
            Public Property AnoLetivo As String
            Public Property CargoDireccao As String
            Public Property DiretorCurso As String
            Public Property DiretorTurma As String
            ''' <summary>
            ''' NomeCurso and NomeTurma are Object while the other names are String, so callers may
            ''' store non-string values in these two.
            ''' </summary>
            Public Property NomeCurso As Object
            Public Property NomeDisciplina As String
            Public Property NomeMod As String
            Public Property NomeModulo As String
            Public Property NomeTurma As Object
            Public Property Professor As String
        End Class
    End Class

End Namespace
