' Layout Relatorios.Profissional.P02_pauta_avaliacao_modulo: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Sets up the Telerik report "P02_pauta_avaliacao_modulo". The two-argument constructor passes
    ''' a Construtor and a Boolean to Conteudo.Recebe under "c" and "comAssinatura". AddSource
    ''' passes a DataTable to Conteudo.AcrescentaDados under "dt". The Construtor holds header text
    ''' and three Esconde flags.
    ''' </summary>
    Public Class P02_pauta_avaliacao_modulo
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P02_pauta_avaliacao_modulo"
            DocumentName = "P02_pauta_avaliacao_modulo"
        End Sub

        Public Sub New(c As Global.Relatorios.Profissional.P02_pauta_avaliacao_modulo.Construtor, comAssinatura As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "c", c)
            Global.Relatorios.Conteudo.Recebe(Me, "comAssinatura", comAssinatura)
        End Sub

        ''' <summary>
        ''' Each call hands its table over under the same literal key "dt", whichever constructor
        ''' built the report.
        ''' </summary>
        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        Public Class Construtor

            ''' <summary>
            ''' AnoInicioFim is Object, so it accepts any value, while every other header property
            ''' is String or Boolean.
            ''' </summary>
            Public Property AnoInicioFim As Object
            Public Property AnoLetivo As String
            Public Property CargoDireccao As String
            Public Property DataProfessor As String
            Public Property EscondeDataRelatorio As Boolean
            Public Property EscondeDiretor As Boolean
            Public Property EscondeDT As Boolean
            Public Property NomeCurso As String
            Public Property NomeDisciplina As String
            Public Property NomeMod As String
            Public Property NomeModulo As String
            Public Property NomeTurma As String
            Public Property TituloDT As String
        End Class
    End Class

End Namespace
