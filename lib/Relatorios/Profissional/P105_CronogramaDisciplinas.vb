' Layout family Relatorios.Profissional.P105_CronogramaDisciplinas: the report view and the data types its callers fill.

Namespace Relatorios.Profissional.P105_CronogramaDisciplinas

    ''' <summary>
    ''' Holds the header values for Relatorio, the Telerik report "P105_CronogramaDisciplinas"
    ''' declared beside it in the same namespace rather than nested inside it. Relatorio's
    ''' constructor passes this Construtor and the mostraAulasCriar flag to Conteudo.Recebe under
    ''' "cons" and "mostraAulasCriar". Its AddSource passes data of any type under "dt".
    ''' </summary>
    Public Class Construtor

        ''' <summary>
        ''' Unlike P105.Construtor, AnoInicioFim, NomeCurso and NomeTurma are Object here, so
        ''' non-string values compile.
        ''' </summary>
        Public Property AnoInicioFim As Object
        Public Property AnoLetivo As String
        Public Property LegendaTemposCurriculares As String
        Public Property LegendaTemposDados As String
        Public Property LegendaTemposFaltam As String
        Public Property NomeCurso As Object
        Public Property NomeMod As String
        Public Property NomeTurma As Object
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P105_CronogramaDisciplinas"
            DocumentName = "P105_CronogramaDisciplinas"
        End Sub

        Public Sub New(cons As Global.Relatorios.Profissional.P105_CronogramaDisciplinas.Construtor, mostraAulasCriar As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cons", cons)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraAulasCriar", mostraAulasCriar)
        End Sub

        Public Sub AddSource(dt As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
