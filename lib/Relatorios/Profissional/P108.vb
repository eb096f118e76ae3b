' Layout Relatorios.Profissional.P108: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Sets up the Telerik report "P108", which takes values both through its constructor and
    ''' through SetToReport. The constructor passes a Construtor under "construtor" to
    ''' Conteudo.Recebe, and SetToReport passes a single Formula under "formula" the same way.
    ''' Construtor holds three strings. Formula holds Aluno and EE text variants, a
    ''' System.Drawing.Image, a legend list and five Boolean flags.
    ''' </summary>
    Public Class P108
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P108"
            DocumentName = "P108"
        End Sub

        Public Sub New(construtor As Global.Relatorios.Profissional.P108.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>
        ''' Uses Conteudo.Recebe, as the constructor does, rather than Conteudo.AcrescentaDados, so
        ''' it takes a single Formula instead of a list.
        ''' </summary>
        Public Sub SetToReport(formula As Global.Relatorios.Profissional.P108.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub

        Public Class Construtor

            Public Property AnoInicioFim As String
            Public Property NomeCurso As String
            Public Property NomeMod As String
        End Class

        Public Class Formula

            ''' <summary>
            ''' Ano, AnoLetivo, AnoLetivoCorrente and AnoLetivoSeguinte are four separate strings.
            ''' Nothing here derives one from another.
            ''' </summary>
            Public Property Ano As String
            Public Property AnoLetivo As String
            Public Property AnoLetivoCorrente As String
            Public Property AnoLetivoSeguinte As String
            Public Property ConsentimentosEE As Object
            Public Property DescricaoQuemAssina As String
            Public Property EmailAluno As String
            Public Property EmailEE As String
            Public Property EnquadramentoEE As String
            Public Property Foto As System.Drawing.Image
            ''' <summary>
            ''' A List of SubLegenda.Legenda from the Relatorios.Profissional namespace. It has no
            ''' initializer, so it stays Nothing until a caller assigns a list.
            ''' </summary>
            Public Property LegendaEnquadramento As System.Collections.Generic.List(Of Global.Relatorios.Profissional.SubLegenda.Legenda)
            Public Property LegendaFolhaSeparada As Boolean
            Public Property LocalidadeAluno As String
            Public Property LocalidadeEE As String
            Public Property MostraAutorizacaoSaida As Boolean
            Public Property MostraConsentimentos As Boolean
            Public Property MostraEnquadramento As Boolean
            Public Property MostraLicenciamento As Boolean
            Public Property NomeAluno As String
            Public Property NomeEE As String
            Public Property NumeroSigo As String
            Public Property NumProcesso As String
            Public Property Observacoes As String
            Public Property ParentescoEE As String
            Public Property ResidenciaAluno As String
            Public Property ResidenciaEE As String
            Public Property TelefoneAluno As String
            Public Property TelefoneEE As String
            Public Property TelemovelAluno As String
            Public Property TelemovelEE As String
            Public Property Turma As String
        End Class
    End Class

End Namespace
