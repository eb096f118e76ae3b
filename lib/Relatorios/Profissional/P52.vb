' Layout Relatorios.Profissional.P52: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' The constructor passes a Construtor header and two Booleans. AddSource passes a row table.
    ''' SetCabecalhoDaTabela passes two header objects through Recebe.
    ''' </summary>
    Public Class P52
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P52"
            DocumentName = "P52"
        End Sub

        ''' <summary>
        ''' _MostraAverbamento and _ImprimirComLinhasAlternadas are passed as separate values keyed
        ''' by their parameter names, not as fields of Construtor.
        ''' </summary>
        Public Sub New(reportParameters As Global.Relatorios.Profissional.P52.Construtor, _MostraAverbamento As Boolean, _ImprimirComLinhasAlternadas As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "reportParameters", reportParameters)
            Global.Relatorios.Conteudo.Recebe(Me, "_MostraAverbamento", _MostraAverbamento)
            Global.Relatorios.Conteudo.Recebe(Me, "_ImprimirComLinhasAlternadas", _ImprimirComLinhasAlternadas)
        End Sub

        Public Sub AddSource(dT As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dT", dT)
        End Sub

        ''' <summary>
        ''' The keys are the literal strings "_NomeModulo" and "_NomeModulos", equal to the
        ''' parameter names rather than the type names.
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(_NomeModulo As Global.Relatorios.Profissional.P52.NomeDisciplina, _NomeModulos As Global.Relatorios.Profissional.P52.NomeModulo)
            Global.Relatorios.Conteudo.Recebe(Me, "_NomeModulo", _NomeModulo)
            Global.Relatorios.Conteudo.Recebe(Me, "_NomeModulos", _NomeModulos)
        End Sub

        Public Sub SetToReport()
        End Sub

        ''' <summary>
        ''' The three Esconde flags are Booleans that start False unless the caller sets them.
        ''' </summary>
        Public Class Construtor

            Public Property AnoInicioFim As String
            Public Property AnoLetivo As String
            Public Property CargoDireccao As String
            Public Property EscondeDiretor As Boolean
            Public Property EscondeDT As Boolean
            Public Property EscondeSecretario As Boolean
            Public Property LocalidadeEscola As String
            Public Property NomeCurso As String
            Public Property NomeDireccao As String
            Public Property NomeDT As String
            Public Property NomeMod As String
            Public Property NomeSecretario As String
            Public Property NomeTurma As String
            Public Property Periodo As String
            Public Property TituloDT As String
            Public Property TituloRelatorio As String
            Public Property TituloSecretario As String
        End Class

        ''' <summary>
        ''' NomeDisciplina and NomeModulo declare no members, so an instance carries nothing but its
        ''' type.
        ''' </summary>
        Public Class NomeDisciplina
        End Class

        Public Class NomeModulo
        End Class
    End Class

End Namespace
