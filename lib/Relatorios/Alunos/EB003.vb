' Layout Relatorios.Alunos.EB003: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' EB003 nests its option type and its header type inside the report class, so callers write
    ''' EB003.Configuracao and EB003.Construtor instead of using a separate namespace.
    ''' </summary>
    Public Class EB003
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB003"
            DocumentName = "EB003"
        End Sub

        ''' <summary>
        ''' Both argument objects go to Conteudo.Recebe in order, valor1 before valor2. Each is sent
        ''' under its own parameter name, after Me.New() has set the report names.
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.EB003.Construtor, valor2 As Global.Relatorios.Alunos.EB003.Configuracao)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' Takes an untyped Object, so the compiler does not limit what shape of data reaches
        ''' Conteudo.AcrescentaDados under the key "dadosAluno".
        ''' </summary>
        Public Sub AddSource(dadosAluno As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dadosAluno", dadosAluno)
        End Sub

        Public Sub AddSourceToAvaliacaoGlobal(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Six Boolean switches. A fresh instance has all of them False until the caller sets them.
        ''' </summary>
        Public Class Configuracao

            Public Property DisciplinaNaMesmaPagina As Boolean
            Public Property Intercalar As Boolean
            Public Property MostraAvaliacaoGlobal As Boolean
            Public Property MostraDominio As Boolean
            Public Property MostraNotaDominio As Boolean
            Public Property MostraTransita As Boolean
        End Class

        ''' <summary>
        ''' Ano, ApreciacaoGlobal, CicloEnsino, MedidasApoio and Turma are Object, so they accept a
        ''' value of any type, including Nothing; the rest are String.
        ''' </summary>
        Public Class Construtor

            Public Property Alineas As String
            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As Object
            Public Property CicloEnsino As Object
            Public Property IDRelatorio As String
            Public Property MedidasApoio As Object
            Public Property NomeAluno As String
            Public Property Periodo As String
            Public Property TituloDocente As String
            Public Property Transita As String
            Public Property Turma As Object
        End Class
    End Class

End Namespace
