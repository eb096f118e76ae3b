' Layout Relatorios.Profissional.P14: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    Public Class P14
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P14"
            DocumentName = "P14"
        End Sub

        Public Sub New(c As Global.Relatorios.Profissional.P14.Construtor, modificacao014i As Object, usar2modificadores As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "c", c)
            Global.Relatorios.Conteudo.Recebe(Me, "modificacao014i", modificacao014i)
            Global.Relatorios.Conteudo.Recebe(Me, "usar2modificadores", usar2modificadores)
        End Sub

        Public Sub SetToReport(dT As System.Data.DataTable, cabecalho As Global.Relatorios.Profissional.P14.Cabecalho)
            Global.Relatorios.Conteudo.Recebe(Me, "dT", dT)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
        End Sub

        Public Class Cabecalho
        End Class

        Public Class Construtor

            Public Property AnoInicioFim As String
            Public Property AnoLetivo As String
            Public Property CargoDireccao As String
            Public Property EscondeDC As Boolean
            Public Property EscondeDT As Boolean
            Public Property EscondeDiretor As Boolean
            Public Property EscondeSecretario As Boolean
            Public Property Legenda As String
            Public Property LocalidadeEscola As String
            Public Property NomeCurso As String
            Public Property NomeDC As String
            Public Property NomeDT As String
            Public Property NomeDireccao As String
            Public Property NomeEscola As String
            Public Property NomeMod As String
            Public Property NomeSecretario As String
            Public Property NomeTurma As String
            Public Property Periodo As String
            Public Property Periodo2 As String
            Public Property TituloDT As String
            Public Property TituloRelatorio As String
            Public Property TituloSecretario As String
        End Class

        Public Enum TipoRelatorio
            Averbamento
            Caracterizacao
            Normal
            P14P
            PautaAvaliacaoComAverbamento
            PautaAvaliacaoSemAverbamento
            PautaPeriodicaProfissional
            PautaPeriodicaProfissionalComAverbamento
            SemAverbamento
        End Enum
    End Class

End Namespace
