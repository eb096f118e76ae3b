' Layout family Relatorios.Alunos.EB151: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB151

    ''' <summary>
    ''' Type of each entry in the list given to SetToReport. Most address and identity fields are
    ''' Object, while the school's contact fields, Data and DataEmissaoDoc are strings.
    ''' </summary>
    Public Class Formula

        Public Property AnoEscolar As Object
        Public Property AnoLetivo As String
        Public Property beneficiarioEscalaoAaccaoSocial As Object
        Public Property beneficiarioEscalaoBaccaoSocial As Object
        Public Property CodigoEscola As String
        Public Property CodigoPostal As String
        Public Property CodigoPostalEscola As String
        Public Property Concelho As Object
        Public Property ConcelhoEscola As String
        Public Property Curso As Object
        Public Property Data As String
        Public Property DataEmissaoDoc As String
        Public Property DataNascimento As Object
        Public Property EmailEscola As String
        Public Property FaxEscola As String
        Public Property Freguesia As Object
        Public Property FreguesiaEscola As String
        Public Property IDRelatorio As String
        Public Property MoradaAluno As Object
        Public Property MoradaAtividadesLetivas As String
        Public Property NaoPreencherAse As Object
        Public Property NomeAluno As Object
        Public Property NomeEscola As String
        Public Property NomePasse As String
        Public Property NumBI As Object
        Public Property TelfEscola As String
        Public Property TipoDocIdent As String
    End Class

    ''' <summary>
    ''' Passed to the second constructor of Relatorio. Each Boolean starts as False, and TextoOutro
    ''' is a string that starts as Nothing.
    ''' </summary>
    Public Class MotivosAmbitoServicoTransporteEscolar

        Public Property FrequentaCursoNoturno As Boolean
        Public Property Outro As Boolean
        Public Property ResideAreasServidasTransportesUrbanosSuburbanosRegioesLisboaPorto As Boolean
        Public Property ResideMenos3KmEstabelecimentoEnsino As Boolean
        Public Property ResideMenos4KmEstabelecimentoEnsino As Boolean
        Public Property TextoOutro As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB151"
            DocumentName = "EB151"
        End Sub

        ''' <summary>
        ''' Runs the parameterless constructor first, then hands turmaFinanciada and motivosAmbito
        ''' to Conteudo.Recebe in that order, each under a key matching its parameter.
        ''' turmaFinanciada is Object, so a value of any type is accepted.
        ''' </summary>
        Public Sub New(turmaFinanciada As Object, motivosAmbito As Global.Relatorios.Alunos.EB151.MotivosAmbitoServicoTransporteEscolar)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "turmaFinanciada", turmaFinanciada)
            Global.Relatorios.Conteudo.Recebe(Me, "motivosAmbito", motivosAmbito)
        End Sub

        ''' <summary>
        ''' Takes the whole list at once and passes it through Conteudo.Recebe under "formulas",
        ''' rather than through AcrescentaDados as the AddSource methods of the other layouts do.
        ''' </summary>
        Public Sub SetToReport(formulas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB151.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "formulas", formulas)
        End Sub
    End Class

End Namespace
