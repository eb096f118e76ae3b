' Layout Relatorios.Alunos.AN28f_2021: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report view fed in two stages: a Construtor and a Configuracao through Conteudo.Recebe in
    ''' the constructor, then data through two AcrescentaDados calls.
    ''' </summary>
    Public Class AN28f_2021
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN28f_2021"
            DocumentName = "AN28f_2021"
        End Sub

        ''' <summary>
        ''' Takes no flags; only the two typed objects are passed on, keyed "valor1" and "valor2".
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.AN28f_2021.Construtor, valor2 As Global.Relatorios.Alunos.AN28f_2021.Configuracao)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' The DataTable goes on under the key "ds" with no check here, so Nothing passes through
        ''' too.
        ''' </summary>
        Public Sub AddSource(ds As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "ds", ds)
        End Sub

        ''' <summary>
        ''' Typed list keyed "valor1", the same string the constructor uses for the Construtor, but
        ''' passed through AcrescentaDados.
        ''' </summary>
        Public Sub AddSourceToAvaliacaoGlobal(valor1 As System.Collections.Generic.List(Of Global.Relatorios.Alunos.ParametroAvaliacao.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Class Configuracao

            Public Property DisciplinaNaMesmaPagina As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property MostraDominio As Boolean
            Public Property MostraNotaDominio As Boolean
            Public Property MostraTransita As Boolean
        End Class

        ''' <summary>
        ''' Ano and Turma are Object; the remaining eleven members are String.
        ''' </summary>
        Public Class Construtor

            Public Property Alineas As String
            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As String
            Public Property CicloEnsino As String
            Public Property IDRelatorio As String
            Public Property Legenda As String
            Public Property MedidasApoio As String
            Public Property NomeAluno As String
            Public Property Periodo As String
            Public Property TituloDocente As String
            Public Property Transita As String
            Public Property Turma As Object
        End Class
    End Class

End Namespace
