' Layout Relatorios.Alunos.EB195: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Defines the Telerik report "EB195". It takes a Construtor with AnoLetivo and IDRelatorio
    ''' through its constructor, under "valor1". AddSource takes a DataTable under the key
    ''' "dtAlunosMaioresIdade".
    ''' </summary>
    Public Class EB195
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB195"
            DocumentName = "EB195"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.EB195.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' The key is the parameter name, so renaming the parameter only matters if the string
        ''' changes too.
        ''' </summary>
        Public Sub AddSource(dtAlunosMaioresIdade As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dtAlunosMaioresIdade", dtAlunosMaioresIdade)
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
        End Class
    End Class

End Namespace
