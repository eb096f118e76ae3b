' Layout Relatorios.Alunos.AN14: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' This report takes its scalar data as two objects, a Construtor and a Configuracao, instead
    ''' of a long argument list. Its table is appended separately through AddSource.
    ''' </summary>
    Public Class AN14
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN14"
            DocumentName = "AN14"
        End Sub

        ''' <summary>
        ''' Me.New() runs first, so Name and DocumentName are set before Recebe sees Me. Each object
        ''' goes under a key equal to its parameter name.
        ''' </summary>
        Public Sub New(mapForm As Global.Relatorios.Alunos.AN14.Construtor, config As Global.Relatorios.Alunos.AN14.Configuracao)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "mapForm", mapForm)
            Global.Relatorios.Conteudo.Recebe(Me, "config", config)
        End Sub

        ''' <summary>
        ''' Appends the table with AcrescentaDados under the key "tabelaEB056". The parameter is
        ''' typed Object, so any value compiles.
        ''' </summary>
        Public Sub AddSource(tabelaEB056 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "tabelaEB056", tabelaEB056)
        End Sub

        ''' <summary>
        ''' The Boolean switches read False until set, so a new Configuracao starts with all six
        ''' off. NumeroAluno holds the zero value of its enum until assigned.
        ''' </summary>
        Public Class Configuracao

            Public Property DisciplinaNaMesmaPagina As Boolean
            Public Property Intercalar As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property MostraDominio As Boolean
            Public Property MostraNotaDominio As Boolean
            Public Property MostraTransita As Boolean
            Public Property NumeroAluno As Global.Relatorios.Alunos.Enums.NumeroAluno
        End Class

        Public Class Construtor

            Public Property Alineas As String
            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As Object
            Public Property CicloEnsino As String
            Public Property CodigoPostalEE As String
            Public Property EncEducacao As String
            Public Property IDRelatorio As String
            Public Property LocalidadeEE As String
            Public Property MedidasApoio As Object
            Public Property MoradaEE As String
            Public Property Nivel As String
            Public Property NomeAluno As Object
            ''' <summary>
            ''' NProcesso is Integer, so an unset value reads 0 rather than Nothing, unlike the
            ''' String and Object members around it.
            ''' </summary>
            Public Property NProcesso As Integer
            Public Property Periodo As Object
            Public Property TituloDocente As Object
            Public Property Transita As String
            Public Property Turma As Object
        End Class
    End Class

End Namespace
