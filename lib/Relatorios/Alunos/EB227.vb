' Layout family Relatorios.Alunos.EB227: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB227

    Public Class Aluno

        Public Property NomeAluno As Object
        Public Property NumeroInterno As Object
    End Class

    Public Class Construtor

        Public Property AnoLetivo As String
        Public Property Curso As Object
        Public Property DiretorTurma As Object
        Public Property Turma As Object
    End Class

    Public Class Instrumento

        ''' <summary>
        ''' Starts as Nothing, unlike Linha.Instrumentos, so a new Instrumento needs a list assigned
        ''' before pupils are added.
        ''' </summary>
        Public Property Alunos As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB227.Aluno)
        Public Property NomeInstrumento As Object
    End Class

    Public Class Linha

        Public Property Aluno As Global.Relatorios.Alunos.EB227.Aluno
        Public Property Instrumento As Global.Relatorios.Alunos.EB227.Instrumento
        ''' <summary>
        ''' Created empty with each Linha. The single Aluno and Instrumento references beside it
        ''' start as Nothing.
        ''' </summary>
        Public Property Instrumentos As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB227.Instrumento) = New System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB227.Instrumento)
        Public Property NomeDocente As Object
        Public Property NumeroProcesso As Object
    End Class

    Public Class RelatorioEB227
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB227"
            DocumentName = "EB227"
        End Sub

        ''' <summary>
        ''' construtor is typed Object, so any value compiles here, a Construtor or Nothing
        ''' included. It goes on under "construtor", and valor2 under "valor2".
        ''' </summary>
        Public Sub New(construtor As Object, valor2 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        ''' <summary>
        ''' The key is the literal "dadosRelatório" with an accented ó, so anything matching on it
        ''' must use that same character.
        ''' </summary>
        Public Sub SetToReport(dadosRelatório As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB227.Linha))
            Global.Relatorios.Conteudo.Recebe(Me, "dadosRelatório", dadosRelatório)
        End Sub
    End Class

End Namespace
