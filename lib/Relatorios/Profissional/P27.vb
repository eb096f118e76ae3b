' Layout Relatorios.Profissional.P27: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' The constructor takes a Construtor header plus two Boolean switches. AddSource takes a row
    ''' table under the key "dtSumarios".
    ''' </summary>
    Public Class P27
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P27"
            DocumentName = "P27"
        End Sub

        ''' <summary>
        ''' valor2 and _IncluirHoraInicioFim go to Recebe as separate values, not inside Construtor,
        ''' each keyed by its parameter name.
        ''' </summary>
        Public Sub New(reportConstruct As Global.Relatorios.Profissional.P27.Construtor, valor2 As Boolean, _IncluirHoraInicioFim As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "reportConstruct", reportConstruct)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
            Global.Relatorios.Conteudo.Recebe(Me, "_IncluirHoraInicioFim", _IncluirHoraInicioFim)
        End Sub

        Public Sub AddSource(dtSumarios As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dtSumarios", dtSumarios)
        End Sub

        Public Class Construtor

            Public Property AnoInicioFim As Object
            Public Property AnoLetivo As String
            ''' <summary>
            ''' MostraDataImpressao starts False unless the caller sets it.
            ''' </summary>
            Public Property MostraDataImpressao As Boolean
            Public Property NomeCurso As String
            Public Property NomeMod As String
            Public Property NomeTurma As String
        End Class
    End Class

End Namespace
