' Layout family Relatorios.Alunos.AN04: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN04

    ''' <summary>
    ''' Construtor holds the header and signature fields and enters through the constructor,
    ''' separately from the Formula list given to SetToReport.
    ''' </summary>
    Public Class Construtor

        ''' <summary>
        ''' The signature date is split: DiaAssinatura and AnoAssinatura are Integer, MesAssinatura
        ''' is String; an Integer left unset stays 0, so an unfilled day reaches the report as 0
        ''' rather than Nothing.
        ''' </summary>
        Public Property AnoAssinatura As Integer
        Public Property AnoLetivo As String
        Public Property AreaFormacao As Object
        Public Property ArquivoIdentificacao_BI As String
        Public Property Curso As Object
        Public Property DataEmissao_BI As String
        Public Property DataNascimento As String
        Public Property DiaAssinatura As Integer
        Public Property Diretor_Instituto As String
        Public Property LocalidadeAssinatura As String
        Public Property MesAssinatura As String
        Public Property Naturalidade As String
        Public Property NomeAluno As String
        Public Property NomeEscola As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property Numero_BI As String
        Public Property NumeroFolhaLivroTermos As Object
        Public Property NumeroProcessoIndividual As Object
        Public Property Provincia As String
        Public Property Regime As String
        Public Property SubDiretorPedagogico As String
    End Class

    ''' <summary>
    ''' One Formula is one entry of the list; its four properties are all Object, so any value type
    ''' is accepted for the numeric and spelled-out grade alike.
    ''' </summary>
    Public Class Formula

        Public Property Disciplinas As Object
        Public Property Formacao As Object
        Public Property NotaNumericas As Object
        Public Property NotaPorExtenso As Object
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN04"
            DocumentName = "AN04"
        End Sub

        ''' <summary>
        ''' Me.New() sets Name and DocumentName first; the Construtor then goes to Recebe under the
        ''' key "construtor".
        ''' </summary>
        Public Sub New(construtor As Global.Relatorios.Alunos.AN04.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        ''' <summary>
        ''' Unlike the other families, SetToReport takes a List of Formula rather than a single
        ''' Formula; the whole list goes to Recebe under the key "f".
        ''' </summary>
        Public Sub SetToReport(f As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN04.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "f", f)
        End Sub
    End Class

End Namespace
