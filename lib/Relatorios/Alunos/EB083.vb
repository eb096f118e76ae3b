' Layout Relatorios.Alunos.EB083: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB083
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB083"
            DocumentName = "EB083"
        End Sub

        ''' <summary>
        ''' Chains to the parameterless constructor, then hands the Construtor to Recebe under
        ''' "oConstrutor".
        ''' </summary>
        Public Sub New(oConstrutor As Global.Relatorios.Alunos.EB083.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "oConstrutor", oConstrutor)
        End Sub

        ''' <summary>
        ''' The parameter is Object, so the row type is not enforced. It is passed to
        ''' AcrescentaDados under "list".
        ''' </summary>
        Public Sub AddSource(list As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "list", list)
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property DataXaY As String
            Public Property IDRelatorio As String
            Public Property Turma As String
        End Class

        ''' <summary>
        ''' Aulas and Tempos are Integer while Horas is Double, so only Horas can hold a fraction
        ''' such as 1.5. Nothing here converts between them.
        ''' </summary>
        Public Class Formula

            Public Property Disciplina As String
            Public Property Docente As String
            Public Property Aulas As Integer
            Public Property Tempos As Integer
            Public Property Horas As Double
        End Class
    End Class

End Namespace
