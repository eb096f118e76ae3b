' Layout family Relatorios.Alunos.EB039: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB039

    ''' <summary>
    ''' Construtor, Formula and Relatorio make up layout EB039: a caller fills a Construtor with
    ''' AnoLetivo, Escola and Turma and passes it to the Relatorio constructor, then hands a list of
    ''' Formula rows to SetToReport. Both values reach Conteudo.Recebe, under the keys cround and
    ''' ro.
    ''' </summary>
    Public Class Construtor

        Public Property AnoLetivo As String
        Public Property Escola As Object
        Public Property Turma As Object
    End Class

    Public Class Formula

        Public Property Aluno As Object
        Public Property Data As Object
        Public Property Disciplina As Object
        Public Property Docente As Object
        Public Property NumProcesso As Object
        Public Property TextoComportamento As Object
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB039"
            DocumentName = "EB039"
        End Sub

        Public Sub New(cround As Global.Relatorios.Alunos.EB039.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cround", cround)
        End Sub

        Public Sub SetToReport(ro As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB039.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "ro", ro)
        End Sub
    End Class

End Namespace
