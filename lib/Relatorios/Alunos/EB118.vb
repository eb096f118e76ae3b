' Layout Relatorios.Alunos.EB118: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB118
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB118"
            DocumentName = "EB118"
        End Sub

        ''' <summary>
        ''' Chains to New() first, then passes the Construtor to Recebe under "valor1".
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB118.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Rows go to AcrescentaDados under "aFormulas", while the Construtor reached Recebe in the
        ''' constructor.
        ''' </summary>
        Public Sub AddSource(aFormulas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB118.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "aFormulas", aFormulas)
        End Sub

        Public Sub SetToReport()
        End Sub

        ''' <summary>
        ''' Compared with EB117's Construtor this one adds Professor and Formula drops it, so
        ''' Professor is set once for the report rather than per row.
        ''' </summary>
        Public Class Construtor

            Public Property DataDeXaY As String
            Public Property IDRelatorio As String
            Public Property Professor As String
        End Class

        Public Class Formula

            Public Property Cargo As Object
            Public Property Dia As Object
            Public Property Tempo As Object
        End Class
    End Class

End Namespace
