' Layout family Relatorios.Alunos.AN26: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN26

    ''' <summary>
    ''' Record for AN26 with three numbered sets of year values: AnoCurricular, AnoLectivo,
    ''' NumeroTurma, Situacao and Turma each come with suffixes 1, 2 and 3, all Object, so a fourth
    ''' set would need five new properties.
    ''' </summary>
    Public Class Formula

        Public Property AnoCurricular1 As Object
        Public Property AnoCurricular2 As Object
        Public Property AnoCurricular3 As Object
        Public Property AnoLectivo1 As Object
        Public Property AnoLectivo2 As Object
        Public Property AnoLectivo3 As Object
        ''' <summary>
        ''' Formula never creates this list, so it is Nothing until the caller assigns the list of
        ''' Avaliacao.
        ''' </summary>
        Public Property Avaliacoes As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN26.Formula.Avaliacao)
        Public Property Comuna As Object
        Public Property DataEmissao As String
        Public Property DataNascimento As String
        Public Property DME As String
        ''' <summary>
        ''' Object here, so the photo can be any value the caller chooses, unlike AN22, where the
        ''' photo property is typed System.Drawing.Image.
        ''' </summary>
        Public Property FotografiaAluno As Object
        Public Property IDRelatorio As String
        Public Property Legenda As String
        Public Property LocalEmissao As String
        Public Property Morada As String
        Public Property Municipio As String
        Public Property Naturalidade As String
        Public Property NomeAluno As String
        Public Property NomeEscola As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumDocID As String
        Public Property NumeroTurma1 As Object
        Public Property NumeroTurma2 As Object
        Public Property NumeroTurma3 As Object
        ''' <summary>
        ''' NumProcesso is the only value-type member of Formula and reads 0 when unset; every other
        ''' member starts as Nothing.
        ''' </summary>
        Public Property NumProcesso As Integer
        Public Property Provincia As String
        Public Property ProvinciaEscola As String
        Public Property ProvinciaMorada As String
        Public Property Situacao1 As Object
        Public Property Situacao2 As Object
        Public Property Situacao3 As Object
        Public Property Telefones As String
        Public Property TipoDocID As String
        Public Property Turma1 As Object
        Public Property Turma2 As Object
        Public Property Turma3 As Object

        ''' <summary>
        ''' Each entry carries a Disciplina and nine values, CAP, CF and CPE with suffixes 1 to 3,
        ''' and each value sits beside a Boolean Negativa flag that is False unless set. These
        ''' suffixes repeat the 1 to 3 numbering of Formula's year values.
        ''' </summary>
        Public Class Avaliacao

            Public Property CAP1 As Object
            Public Property CAP1Negativa As Boolean
            Public Property CAP2 As Object
            Public Property CAP2Negativa As Boolean
            Public Property CAP3 As Object
            Public Property CAP3Negativa As Boolean
            Public Property CF1 As Object
            Public Property CF1Negativa As Boolean
            Public Property CF2 As Object
            Public Property CF2Negativa As Boolean
            Public Property CF3 As Object
            Public Property CF3Negativa As Boolean
            Public Property CPE1 As Object
            Public Property CPE1Negativa As Boolean
            Public Property CPE2 As Object
            Public Property CPE2Negativa As Boolean
            Public Property CPE3 As Object
            Public Property CPE3Negativa As Boolean
            Public Property Disciplina As Object
        End Class
    End Class

    ''' <summary>
    ''' Only the parameterless constructor exists, so the whole Formula arrives through SetToReport.
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN26"
            DocumentName = "AN26"
        End Sub

        ''' <summary>
        ''' Sends the Formula, with its Avaliacoes list, to Conteudo.Recebe under the literal key
        ''' "relEntity".
        ''' </summary>
        Public Sub SetToReport(relEntity As Global.Relatorios.Alunos.AN26.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "relEntity", relEntity)
        End Sub
    End Class

End Namespace
