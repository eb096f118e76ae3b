' Layout Relatorios.Alunos.AN28: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report view whose header values come in through the constructor and whose data come through
    ''' two AddSource methods, each keyed by a string.
    ''' </summary>
    Public Class AN28
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN28"
            DocumentName = "AN28"
        End Sub

        ''' <summary>
        ''' Passes the Construtor, the Configuracao and the _isFinal flag to Conteudo.Recebe after
        ''' Me.New() has set the names; the keys repeat the parameter names.
        ''' </summary>
        Public Sub New(constructor As Global.Relatorios.Alunos.AN28.Construtor, valor2 As Global.Relatorios.Alunos.AN28.Configuracao, _isFinal As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "constructor", constructor)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
            Global.Relatorios.Conteudo.Recebe(Me, "_isFinal", _isFinal)
        End Sub

        Public Sub AddSource(vDadosAvaliacao As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "vDadosAvaliacao", vDadosAvaliacao)
        End Sub

        ''' <summary>
        ''' Takes Object, so any value, Nothing included, reaches AcrescentaDados under the key
        ''' "valor1".
        ''' </summary>
        Public Sub AddSourceToAvaliacaoGlobal(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Five Boolean switches, each False unless the caller sets it.
        ''' </summary>
        Public Class Configuracao

            Public Property DisciplinaNaMesmaPagina As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property MostraDominio As Boolean
            Public Property MostraNotaDominio As Boolean
            Public Property MostraTransita As Boolean
        End Class

        ''' <summary>
        ''' Header values. Ano, ApreciacaoGlobal, MedidasApoio, NomeAluno, Periodo, TituloDocente
        ''' and Turma are Object; the other seven are String.
        ''' </summary>
        Public Class Construtor

            Public Property Alineas As String
            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As Object
            Public Property CicloEnsino As String
            Public Property IDRelatorio As String
            Public Property Legenda As String
            Public Property MedidasApoio As Object
            Public Property NomeAluno As Object
            Public Property NomeColunaCPECE As String
            Public Property Periodo As Object
            Public Property TituloDocente As Object
            Public Property Transita As String
            Public Property Turma As Object
        End Class
    End Class

End Namespace
