' Layout Relatorios.Profissional.P098: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Sets up the Telerik report "P098". The constructor passes a Construtor to Conteudo.Recebe
    ''' under "oConstrutor". AddRows passes a List of Formula.VolumeFormacaoPTurma to
    ''' Conteudo.AcrescentaDados under "listaHashs". Each row holds four Double counts beside
    ''' Disciplina and Professor text, and the Construtor holds four String properties named Sum
    ''' followed by those same count names.
    ''' </summary>
    Public Class P098
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P098"
            DocumentName = "P098"
        End Sub

        Public Sub New(oConstrutor As Global.Relatorios.Profissional.P098.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "oConstrutor", oConstrutor)
        End Sub

        ''' <summary>
        ''' The list element is the nested VolumeFormacaoPTurma, not Formula, which declares no
        ''' properties of its own.
        ''' </summary>
        Public Sub AddRows(listaHashs As System.Collections.Generic.List(Of Global.Relatorios.Profissional.P098.Formula.VolumeFormacaoPTurma))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "listaHashs", listaHashs)
        End Sub

        Public Sub SetToReport()
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property Data As String
            Public Property DataDeXaY As String
            Public Property DiretorCurso As String
            Public Property Empresa As String
            Public Property EscolaLicenciada As String
            Public Property IDRelatorio As String
            Public Property MostraLicenciamento As Boolean
            Public Property NomeTurma As Object
            ''' <summary>
            ''' These Sum properties are String while the same-named row counts are Double. Nothing
            ''' in this class ties them together, so a caller that fills them converts the value to
            ''' text itself.
            ''' </summary>
            Public Property SumVolumeFormacaoPTurma_NumHorasAnoLetivo As String
            Public Property SumVolumeFormacaoPTurma_TemposAnoLetivo As String
            Public Property SumVolumeFormacaoPTurma_TemposEmFalta As String
            Public Property SumVolumeFormacaoPTurma_TemposLeccionados As String
            Public Property ValoresEmTempos As Boolean
        End Class

        Public Class Formula

            Public Class VolumeFormacaoPTurma

                Public Property DataPrevistaConclusao As String
                Public Property Disciplina As String
                ''' <summary>
                ''' Double lets each count hold fractions such as 1.5. The three Tempos counts are
                ''' Double as well.
                ''' </summary>
                Public Property NumHorasAnoLetivo As Double
                Public Property Professor As String
                Public Property TemposAnoLetivo As Double
                Public Property TemposEmFalta As Double
                Public Property TemposLeccionados As Double
            End Class
        End Class
    End Class

End Namespace
