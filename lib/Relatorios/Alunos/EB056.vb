' Layout Relatorios.Alunos.EB056: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report class for the EB056 layout, built on the Telerik Reporting Report base class, with
    ''' its input types nested inside it.
    ''' </summary>
    Public Class EB056
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Both Name and DocumentName are set to "EB056"; the two-argument constructor chains here
        ''' first, so both are set before any value is handed to Conteudo.
        ''' </summary>
        Public Sub New()
            Name = "EB056"
            DocumentName = "EB056"
        End Sub

        ''' <summary>
        ''' Each argument goes to Conteudo.Recebe under a string key that matches its parameter
        ''' name, so renaming a key here changes what Conteudo receives.
        ''' </summary>
        Public Sub New(builder As Global.Relatorios.Alunos.EB056.Construtor, valor2 As Global.Relatorios.Alunos.EB056.Configuracao)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "builder", builder)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' Overload that passes a single table to Conteudo.AcrescentaDados under the key "t"; the
        ''' three-argument overload uses "dt" instead.
        ''' </summary>
        Public Sub AddSource(t As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "t", t)
        End Sub

        ''' <summary>
        ''' The key "valor2" here carries a String, while the constructor passes a Configuracao
        ''' under that same key.
        ''' </summary>
        Public Sub AddSource(dt As System.Data.DataTable, valor2 As String, valor3 As String)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
            Global.Relatorios.Conteudo.Recebe(Me, "valor3", valor3)
        End Sub

        ''' <summary>
        ''' The value is typed Object, so no type check happens before it reaches AcrescentaDados
        ''' under the key "valor1".
        ''' </summary>
        Public Sub AddSourceToAvaliacaoGlobal(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Options object passed to Recebe as "valor2"; NumeroAluno is the only member that is not
        ''' Boolean.
        ''' </summary>
        Public Class Configuracao

            Public Property DisciplinaNaMesmaPagina As Boolean
            Public Property Intercalar As Boolean
            Public Property MostraAvaliacaoECTPAF As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property MostraDominio As Boolean
            Public Property MostraMorada As Boolean
            Public Property MostraNotaDominio As Boolean
            Public Property MostraTransita As Boolean
            Public Property NumeroAluno As Object
        End Class

        ''' <summary>
        ''' Values object passed to Recebe as "builder"; most members are strings, while Ano,
        ''' CursoEcoFinanciado, NomeAluno, TituloDocente and Turma are typed Object.
        ''' </summary>
        Public Class Construtor

            Public Property Alineas As String
            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As String
            Public Property CicloEnsino As String
            Public Property CodigoPostalEE As String
            Public Property CursoEcoFinanciado As Object
            Public Property EncEducacao As String
            Public Property IDRelatorio As String
            Public Property LocalidadeEE As String
            Public Property MedidasApoio As String
            Public Property MoradaEE As String
            Public Property Nivel As String
            Public Property NomeAluno As Object
            Public Property NProcesso As String
            Public Property Periodo As String
            Public Property TituloDocente As Object
            Public Property Transita As String
            Public Property Turma As Object
        End Class
    End Class

End Namespace
