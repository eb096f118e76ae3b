' Layout family Relatorios.Alunos.EB005: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB005

    ''' <summary>
    ''' Reaches the report through AddSource rather than the constructor. DataNascimento is a Date
    ''' value type, so an unset birth date is the Date default of 1 January year 1, not Nothing.
    ''' PrintaASE, Secundario and TeveFrequencia default to False.
    ''' </summary>
    Public Class Formula

        Public Property Ano As String
        Public Property AnoLetivoCorrente As String
        Public Property Ase As String
        Public Property Concelho As Object
        Public Property ConcelhoEscola As String
        Public Property Curso As String
        Public Property DataCertidao As String
        Public Property DataNascimento As Date
        Public Property Estrangeiro As Object
        Public Property Freguesia As Object
        Public Property IDRelatorio As String
        Public Property Naturalidade As Object
        Public Property NISS As String
        Public Property NomeAluno As String
        Public Property NomeChefeSA As String
        Public Property NomeEscola As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property Numero As String
        Public Property NumProcesso As String
        Public Property Obs As String
        Public Property PrintaASE As Boolean
        Public Property Secundario As Boolean
        Public Property ServicoAdmin As String
        Public Property TeveFrequencia As Boolean
        Public Property TextoFrequencia As String
        Public Property TextoSituacao As String
        Public Property Turma As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Name and DocumentName both get the report code. In Telerik Reporting, DocumentName is
        ''' the default name given to an exported document.
        ''' </summary>
        Public Sub New()
            Name = "EB005"
            DocumentName = "EB005"
        End Sub

        ''' <summary>
        ''' The only argument is one Boolean, passed to Conteudo.Recebe under its parameter name.
        ''' The parameterless constructor never sends it.
        ''' </summary>
        Public Sub New(esteEstaFinanciadaAQuadro As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "esteEstaFinanciadaAQuadro", esteEstaFinanciadaAQuadro)
        End Sub

        ''' <summary>
        ''' Passes the Formula to Conteudo.AcrescentaDados under the key "formula".
        ''' </summary>
        Public Sub AddSource(formula As Global.Relatorios.Alunos.EB005.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formula", formula)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
