' Layout family Relatorios.Alunos.AN26_2021: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN26_2021

    ''' <summary>
    ''' The numbered fields here come in three copies, 1 to 3, not four. NumProcesso is Integer, so
    ''' it reads 0 when unset, and Comuna is Object.
    ''' </summary>
    Public Class Formula

        Public Property AnoCurricular1 As Object
        Public Property AnoCurricular2 As Object
        Public Property AnoCurricular3 As Object
        Public Property AnoLectivo1 As Object
        Public Property AnoLectivo2 As Object
        Public Property AnoLectivo3 As Object
        ''' <summary>
        ''' Nothing until a caller assigns a list.
        ''' </summary>
        Public Property Avaliacoes As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN26_2021.Formula.Avaliacao)
        Public Property Comuna As Object
        Public Property DataEmissao As String
        Public Property DataNascimento As String
        Public Property DME As String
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
        ''' EXA, MF and MFMFD each run 1 to 3 with a Boolean Negativa companion. That gives 9 values
        ''' and 9 flags plus Disciplina, 19 properties. As elsewhere, the caller sets each flag
        ''' separately from its value.
        ''' </summary>
        Public Class Avaliacao

            Public Property Disciplina As String
            Public Property EXA1 As Object
            Public Property EXA1Negativa As Boolean
            Public Property EXA2 As Object
            Public Property EXA2Negativa As Boolean
            Public Property EXA3 As Object
            Public Property EXA3Negativa As Boolean
            Public Property MF1 As Object
            Public Property MF1Negativa As Boolean
            Public Property MF2 As Object
            Public Property MF2Negativa As Boolean
            Public Property MF3 As Object
            Public Property MF3Negativa As Boolean
            Public Property MFMFD1 As Object
            Public Property MFMFD1Negativa As Boolean
            Public Property MFMFD2 As Object
            Public Property MFMFD2Negativa As Boolean
            Public Property MFMFD3 As Object
            Public Property MFMFD3Negativa As Boolean
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Both names are set to "AN26_2021".
        ''' </summary>
        Public Sub New()
            Name = "AN26_2021"
            DocumentName = "AN26_2021"
        End Sub

        ''' <summary>
        ''' Me.New() runs first so the names are set. eExame then goes to Recebe under the key
        ''' "eExame".
        ''' </summary>
        Public Sub New(eExame As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "eExame", eExame)
        End Sub

        ''' <summary>
        ''' The data object is passed under the key "frml". The parameter is typed to
        ''' AN26_2021.Formula.
        ''' </summary>
        Public Sub SetToReport(frml As Global.Relatorios.Alunos.AN26_2021.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "frml", frml)
        End Sub
    End Class

End Namespace
