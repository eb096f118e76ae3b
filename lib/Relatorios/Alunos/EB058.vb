' Layout Relatorios.Alunos.EB058: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report for layout EB058: the constructor passes a Construtor to Conteudo.Recebe under the
    ''' key valor1, and AddSource passes a DataTable to Conteudo.AcrescentaDados under the key ds.
    ''' </summary>
    Public Class EB058
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB058"
            DocumentName = "EB058"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.EB058.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub AddSource(ds As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "ds", ds)
        End Sub

        ''' <summary>
        ''' EB058b and EB058c also take this Construtor in their constructors, so changing its
        ''' properties changes what those layouts receive.
        ''' </summary>
        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property Ciclo As String
            Public Property CursoEcoFinanciado As Object
            Public Property DiretorTurma As String
            Public Property Escola As Object
            Public Property IDRelatorio As String
            Public Property TituloDocente As Object
            Public Property Turma As Object
        End Class
    End Class

End Namespace
