' Layout family Relatorios.Alunos.AN18: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN18

    ''' <summary>
    ''' Plain record for one AN18 entry, sent to the report by AddSource. DataNascimento, Numero,
    ''' NumProcesso, PrintaASE, Secundario and TeveFrequencia are value types that never hold
    ''' Nothing: unset, they read as 1/1/0001, 0, 0 and False.
    ''' </summary>
    Public Class Formula

        Public Property Ano As String
        Public Property AnoLetivoCorrente As String
        Public Property Ase As String
        Public Property ConcelhoEscola As Object
        Public Property Curso As String
        Public Property DataCertidao As Object
        Public Property DataNascimento As Date
        Public Property IDRelatorio As String
        Public Property Morada As String
        Public Property NISS As String
        Public Property NomeAluno As String
        Public Property NomeChefeSA As String
        Public Property NomeEscola As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property Numero As Integer
        Public Property NumProcesso As Integer
        Public Property Obs As String
        Public Property PrintaASE As Boolean
        Public Property Secundario As Boolean
        Public Property ServicoAdmin As String
        Public Property TeveFrequencia As Boolean
        Public Property TextoFrequencia As Object
        Public Property TextoMatricula As String
        Public Property TextoSituacao As String
        Public Property Turma As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN18"
            DocumentName = "AN18"
        End Sub

        ''' <summary>
        ''' isPOPH is the only value this constructor sends, and it goes to Conteudo.Recebe under
        ''' the key "isPOPH" once Me.New() has set the report names.
        ''' </summary>
        Public Sub New(isPOPH As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "isPOPH", isPOPH)
        End Sub

        ''' <summary>
        ''' Each call passes one Formula to Conteudo.AcrescentaDados under the same literal key
        ''' "novoFormula"; the key does not change from call to call.
        ''' </summary>
        Public Sub AddSource(novoFormula As Global.Relatorios.Alunos.AN18.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "novoFormula", novoFormula)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
