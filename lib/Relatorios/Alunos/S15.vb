' Layout Relatorios.Alunos.S15: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class S15
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "S15"
            DocumentName = "S15"
        End Sub

        ''' <summary>
        ''' Chains to the parameterless constructor, then passes the whole Construtor under
        ''' "valor1".
        ''' </summary>
        Public Sub New(valor1 As Global.Relatorios.Alunos.S15.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Passes the DataTable under the key "it"; its columns are not checked here.
        ''' </summary>
        Public Sub AddSource(it As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "it", it)
        End Sub

        Public Sub SetToReport()
        End Sub

        ''' <summary>
        ''' The six Boolean members (Imprimir3Logotipos, MostraDominio, MostraMorada,
        ''' MostraNotaDominio, MostraTransita, RelatorioS015F) are False until set. Ano,
        ''' CicloEnsino, NomeAluno, NumProcesso, Periodo and Turma are Object, so they take any
        ''' value.
        ''' </summary>
        Public Class Construtor

            Public Property Alineas As String
            Public Property Ano As Object
            Public Property AnoLetivo As String
            Public Property ApreciacaoGlobal As String
            Public Property CicloEnsino As Object
            ''' <summary>
            ''' The address members CodPostal, Localidade and Morada are plain text, and nothing
            ''' here ties whether they are set to MostraMorada.
            ''' </summary>
            Public Property CodPostal As String
            Public Property EncEducacao As String
            Public Property IDRelatorio As String
            Public Property Imprimir3Logotipos As Boolean
            Public Property Localidade As String
            Public Property MedidasApoio As String
            Public Property Momento As String
            Public Property Morada As String
            Public Property MostraDominio As Boolean
            Public Property MostraMorada As Boolean
            Public Property MostraNotaDominio As Boolean
            Public Property MostraTransita As Boolean
            Public Property Nivel As String
            Public Property NomeAluno As Object
            Public Property NumProcesso As Object
            Public Property Periodo As Object
            Public Property RelatorioS015F As Boolean
            Public Property TituloDocente As String
            Public Property Transita As String
            Public Property Turma As Object
        End Class
    End Class

End Namespace
