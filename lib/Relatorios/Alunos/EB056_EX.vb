' Layout Relatorios.Alunos.EB056_EX: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report for layout EB056_EX: after New() sets the name, the constructor passes a Construtor
    ''' and a Configuracao to Conteudo.Recebe. AddSource passes the dtAvaliacoes DataTable, and
    ''' AddSourceToAvaliacaoGlobal a list of ParametroAvaliacao.Formula, to
    ''' Conteudo.AcrescentaDados.
    ''' </summary>
    Public Class EB056_EX
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB056_EX"
            DocumentName = "EB056_EX"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.EB056_EX.Construtor, cfg As Global.Relatorios.Alunos.EB056_EX.Configuracao)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "cfg", cfg)
        End Sub

        Public Sub AddSource(dtAvaliacoes As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dtAvaliacoes", dtAvaliacoes)
        End Sub

        ''' <summary>
        ''' The constructor also uses the key valor1 with Recebe; here the same key goes to
        ''' AcrescentaDados instead.
        ''' </summary>
        Public Sub AddSourceToAvaliacaoGlobal(valor1 As System.Collections.Generic.List(Of Global.Relatorios.Alunos.ParametroAvaliacao.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Class Configuracao

            Public Property DisciplinaNaMesmaPagina As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property MostraDominio As Boolean
            Public Property MostraMorada As Boolean
            Public Property MostraTransita As Boolean
            ''' <summary>
            ''' Unlike the Integer NumeroAluno of EB056_ELRALOR, this is an Enums.NumeroAluno value,
            ''' which holds 0 when unset.
            ''' </summary>
            Public Property NumeroAluno As Global.Relatorios.Alunos.Enums.NumeroAluno
        End Class

        Public Class Construtor

            Public Property Alineas As String
            Public Property Ano As Object
            Public Property AnoLetivo As String
            ''' <summary>
            ''' ApreciacaoGlobal and MedidasApoio are Strings here, where EB056_ELRALOR's Construtor
            ''' types them as Object; TituloDocente goes the other way.
            ''' </summary>
            Public Property ApreciacaoGlobal As String
            Public Property CicloEnsino As String
            Public Property CodigoPostalEE As String
            Public Property EncEducacao As String
            Public Property IDRelatorio As String
            Public Property LocalidadeEE As String
            Public Property MedidasApoio As String
            Public Property MoradaEE As String
            Public Property Nivel As String
            Public Property NomeAluno As String
            Public Property NProcesso As Integer
            Public Property Periodo As String
            Public Property TituloDocente As Object
            Public Property Transita As String
            Public Property Turma As Object
        End Class
    End Class

End Namespace
