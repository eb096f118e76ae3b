' Layout family Relatorios.Alunos.AN26A_2021: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN26A_2021

    ''' <summary>
    ''' Carries the same property names as AN26A.Formula, but some types differ. Comuna is String
    ''' here, and NumProcesso is String rather than Integer, so an unset NumProcesso reads Nothing
    ''' instead of 0.
    ''' </summary>
    Public Class Formula

        ''' <summary>
        ''' AnoCurricular, AnoLectivo, NumeroTurma, Situacao and Turma each have four numbered
        ''' Object copies, 1 to 4, so any value type is accepted.
        ''' </summary>
        Public Property AnoCurricular1 As Object
        Public Property AnoCurricular2 As Object
        Public Property AnoCurricular3 As Object
        Public Property AnoCurricular4 As Object
        Public Property AnoLectivo1 As Object
        Public Property AnoLectivo2 As Object
        Public Property AnoLectivo3 As Object
        Public Property AnoLectivo4 As Object
        ''' <summary>
        ''' The list stays Nothing until a caller assigns one, because the class has no initializer
        ''' for it.
        ''' </summary>
        Public Property Avaliacoes As System.Collections.Generic.List(Of Global.Relatorios.Alunos.AN26A_2021.Formula.Avaliacao)
        Public Property Comuna As String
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
        Public Property NumeroTurma4 As Object
        Public Property NumProcesso As String
        Public Property Provincia As String
        Public Property ProvinciaEscola As String
        Public Property ProvinciaMorada As String
        Public Property Situacao1 As Object
        Public Property Situacao2 As Object
        Public Property Situacao3 As Object
        Public Property Situacao4 As Object
        Public Property Telefones As String
        Public Property TipoDocID As String
        Public Property Turma1 As Object
        Public Property Turma2 As Object
        Public Property Turma3 As Object
        Public Property Turma4 As Object

        ''' <summary>
        ''' Disciplina is Object here. EXA, MF and MFD each run 1 to 4 with a Boolean Negativa
        ''' companion, giving 12 values, 12 flags and Disciplina, 25 properties in all. Nothing
        ''' links a value to its flag, so a caller must set both.
        ''' </summary>
        Public Class Avaliacao

            Public Property Disciplina As Object
            Public Property EXA1 As Object
            Public Property EXA1Negativa As Boolean
            Public Property EXA2 As Object
            Public Property EXA2Negativa As Boolean
            Public Property EXA3 As Object
            Public Property EXA3Negativa As Boolean
            Public Property EXA4 As Object
            Public Property EXA4Negativa As Boolean
            Public Property MF1 As Object
            Public Property MF1Negativa As Boolean
            Public Property MF2 As Object
            Public Property MF2Negativa As Boolean
            Public Property MF3 As Object
            Public Property MF3Negativa As Boolean
            Public Property MF4 As Object
            Public Property MF4Negativa As Boolean
            Public Property MFD1 As Object
            Public Property MFD1Negativa As Boolean
            Public Property MFD2 As Object
            Public Property MFD2Negativa As Boolean
            Public Property MFD3 As Object
            Public Property MFD3Negativa As Boolean
            Public Property MFD4 As Object
            Public Property MFD4Negativa As Boolean
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Both names are set to "AN26A_2021". Every other constructor of this class must chain
        ''' here to get them.
        ''' </summary>
        Public Sub New()
            Name = "AN26A_2021"
            DocumentName = "AN26A_2021"
        End Sub

        ''' <summary>
        ''' Me.New() runs first so Name and DocumentName are set. Without that call, this overload
        ''' would leave both unset. Then comExame goes to Conteudo.Recebe under the key "comExame".
        ''' </summary>
        Public Sub New(comExame As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "comExame", comExame)
        End Sub

        ''' <summary>
        ''' The parameter is Object rather than AN26A_2021.Formula, so the compiler accepts any
        ''' argument here. Matching the argument to the layout rests with the caller. The value goes
        ''' to Recebe under the key "form".
        ''' </summary>
        Public Sub SetToReport(form As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "form", form)
        End Sub
    End Class

End Namespace
