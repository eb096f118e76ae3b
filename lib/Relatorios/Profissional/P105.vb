' Layout Relatorios.Profissional.P105: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Sets up the Telerik report "P105". The constructor passes a Construtor and the
    ''' mostraAulasCriar flag to Conteudo.Recebe under "cons" and "mostraAulasCriar". AddSource
    ''' passes dtc to Conteudo.AcrescentaDados. Every Construtor property is String.
    ''' </summary>
    Public Class P105
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P105"
            DocumentName = "P105"
        End Sub

        Public Sub New(cons As Global.Relatorios.Profissional.P105.Construtor, mostraAulasCriar As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cons", cons)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraAulasCriar", mostraAulasCriar)
        End Sub

        ''' <summary>
        ''' dtc is Object, so the compiler accepts any source here, whether a DataTable or a list.
        ''' </summary>
        Public Sub AddSource(dtc As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dtc", dtc)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Construtor

            Public Property AnoInicioFim As String
            Public Property AnoLetivo As String
            Public Property Disciplina As String
            Public Property Docente As String
            Public Property LegendaTemposCurriculares As String
            Public Property LegendaTemposDados As String
            Public Property LegendaTemposFaltam As String
            Public Property NomeCurso As String
            Public Property NomeMod As String
            Public Property NomeTurma As String
        End Class
    End Class

End Namespace
