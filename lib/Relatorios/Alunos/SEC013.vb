' Layout family Relatorios.Alunos.SEC013: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.SEC013

    ''' <summary>
    ''' Carries year, school, diploma, average and pupil fields for the SEC013 report. Relatorio's
    ''' constructor takes an isTurmaPOPH flag and a constructor value, and SetToReport takes a
    ''' retorno value. Each is passed to Relatorios.Conteudo.Recebe under its parameter name.
    ''' </summary>
    Public Class Construtor

        Public Property AnoConclusao As Object
        Public Property AnoLetivo As String
        Public Property ConcelhoEscola As Object
        Public Property DataDiploma As String
        Public Property IDRelatorio As String
        Public Property MediaAcessoEnsinoSuperior As String
        Public Property MediaFinalCurso As String
        Public Property NomeAluno As String
        Public Property NomeCurso As Object
        Public Property NProcesso As String
        Public Property Turma As String
    End Class

    ''' <summary>
    ''' Declares no members.
    ''' </summary>
    Public Class Formula
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "SEC013"
            DocumentName = "SEC013"
        End Sub

        ''' <summary>
        ''' The constructor parameter is typed Object rather than Construtor, so the compiler
        ''' accepts any value here.
        ''' </summary>
        Public Sub New(isTurmaPOPH As Boolean, constructor As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "isTurmaPOPH", isTurmaPOPH)
            Global.Relatorios.Conteudo.Recebe(Me, "constructor", constructor)
        End Sub

        Public Sub SetToReport(retorno As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "retorno", retorno)
        End Sub
    End Class

End Namespace
