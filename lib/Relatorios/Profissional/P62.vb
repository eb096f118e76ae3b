' Layout Relatorios.Profissional.P62: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' The constructor passes a Construtor header plus two Boolean switches through Recebe.
    ''' AddSource passes a row table under the key "dt".
    ''' </summary>
    Public Class P62
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P62"
            DocumentName = "P62"
        End Sub

        ''' <summary>
        ''' _SemRegistoFaltas and utilizaTAScursosProfissionais are passed separately from
        ''' Construtor, each keyed by its parameter name.
        ''' </summary>
        Public Sub New(constru As Global.Relatorios.Profissional.P62.Construtor, _SemRegistoFaltas As Boolean, utilizaTAScursosProfissionais As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "constru", constru)
            Global.Relatorios.Conteudo.Recebe(Me, "_SemRegistoFaltas", _SemRegistoFaltas)
            Global.Relatorios.Conteudo.Recebe(Me, "utilizaTAScursosProfissionais", utilizaTAScursosProfissionais)
        End Sub

        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub

        ''' <summary>
        ''' AnoInicioFim, LocalidadeEscola, NomeCurso and RelatorioExcel are typed Object; the other
        ''' fields are String or Boolean. The four Esconde flags start False.
        ''' </summary>
        Public Class Construtor

            Public Property AnoInicioFim As Object
            Public Property AnoLetivo As String
            Public Property CargoDireccao As String
            Public Property EscondeDataRelatorio As Boolean
            Public Property EscondeDiretor As Boolean
            Public Property EscondeDT As Boolean
            Public Property EscondeSecretario As Boolean
            Public Property LocalidadeEscola As Object
            Public Property NomeCurso As Object
            Public Property NomeDireccao As String
            Public Property NomeDT As String
            Public Property NomeMod As String
            Public Property NomeSecretario As String
            Public Property NomeTurma As String
            Public Property RelatorioExcel As Object
            ''' <summary>
            ''' TituloColunaNumeroProcesso is a String and stays Nothing if the caller leaves it
            ''' unset.
            ''' </summary>
            Public Property TituloColunaNumeroProcesso As String
            Public Property TituloDT As String
            Public Property TituloRelatorio As String
            Public Property TituloSecretario As String
        End Class
    End Class

End Namespace
