' Layout family Relatorios.Profissional.P112: the report view and the data types its callers fill.

Namespace Relatorios.Profissional.P112

    ''' <summary>
    ''' Sets up the Telerik report "P112". Its constructor, SetCabecalho and SetToReport each pass
    ''' one value to Conteudo.Recebe, under "cons" with "_SumariosPorHoraInicioFim", "cabec" and
    ''' "dT". SetToReport(Of T) in the partial declaration copies a table, retypes its Double,
    ''' Integer and Decimal columns to T, and then calls this class's SetToReport.
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P112"
            DocumentName = "P112"
        End Sub

        Public Sub New(cons As Global.Relatorios.Profissional.P112.Relatorio.Construtor, _SumariosPorHoraInicioFim As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cons", cons)
            Global.Relatorios.Conteudo.Recebe(Me, "_SumariosPorHoraInicioFim", _SumariosPorHoraInicioFim)
        End Sub

        Public Sub SetCabecalho(cabec As Global.Relatorios.Profissional.P112.Relatorio.Cabecalho)
            Global.Relatorios.Conteudo.Recebe(Me, "cabec", cabec)
        End Sub

        ''' <summary>
        ''' Reached directly or through SetToReport(Of T). With T as Double, an Integer cell holding
        ''' 3 arrives here as 3.0, while DBNull cells pass through unconverted.
        ''' </summary>
        Public Sub SetToReport(dT As System.Data.DataTable)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
        End Sub

        Public Class Cabecalho
        End Class

        Public Class Construtor

            Public Property AnoInicioFim As String
            Public Property DataDeXaY As String
            Public Property Disciplina As String
            Public Property MostraLicenciamento As Boolean
            Public Property NomeCurso As String
            Public Property NomeMod As String
            Public Property NomeTurma As String
        End Class
    End Class

End Namespace
