' Layout family Relatorios.Alunos.AN05: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN05

    ''' <summary>
    ''' Construtor is the only data type in this family; since Relatorio has no SetToReport, the rel
    ''' constructor argument is the only value handed to Recebe.
    ''' </summary>
    Public Class Construtor

        ''' <summary>
        ''' The issue date is split: day and year are Integer, month is String; an unset Integer
        ''' stays 0.
        ''' </summary>
        Public Property AnoEmissaoDiploma As Integer
        Public Property AnoLetivo As String
        Public Property AreaFormacao As Object
        Public Property ArquivoEmissaoBI As String
        ''' <summary>
        ''' The final classification appears twice, ClassificacaoFinal_extenso as Object and
        ''' ClassificacaoFinal_numero as Integer; the caller sets them separately and nothing here
        ''' keeps them in agreement.
        ''' </summary>
        Public Property ClassificacaoFinal_extenso As Object
        Public Property ClassificacaoFinal_numero As Integer
        Public Property Curso As Object
        Public Property DataEmissaoBI As String
        Public Property DataNascimento As String
        Public Property DiaEmissaoDiploma As Integer
        Public Property Diretor As String
        Public Property Instituto As String
        Public Property LocalidadeEmissaoDiploma As String
        Public Property MesEmissaoDiploma As String
        Public Property Naturalidade As String
        Public Property NomeAluno As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumeroBI As String
        Public Property NumeroProcessoIndividual As Object
        Public Property NumFolhaLivroTermos As Object
        Public Property Provincia As String
        Public Property Regime As String
        Public Property Subdiretor As String
        Public Property TipoFormacao As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN05"
            DocumentName = "AN05"
        End Sub

        ''' <summary>
        ''' Me.New() sets Name and DocumentName first; the Construtor then goes to Recebe under the
        ''' key "rel".
        ''' </summary>
        Public Sub New(rel As Global.Relatorios.Alunos.AN05.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "rel", rel)
        End Sub
    End Class

End Namespace
