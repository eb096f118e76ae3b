' Layout family Relatorios.Alunos.EB121: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB121

    Partial Public Class Formula

        Public Property Data As String
        Public Property Hora As String
        Public Property Sumario As String
        ''' <summary>
        ''' The only Boolean member; it defaults to False when left unset.
        ''' </summary>
        Public Property Presente As Boolean
        Public Property Disciplina As String
        Public Property Professor As String
        Public Property Grupo As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB121"
            DocumentName = "EB121"
        End Sub

        ''' <summary>
        ''' Sends two values to Recebe in order, lst then nomeAluno, each under its own parameter
        ''' name; both are Object, so the compiler checks neither.
        ''' </summary>
        Public Sub SetToReport(lst As Object, nomeAluno As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "lst", lst)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeAluno", nomeAluno)
        End Sub
    End Class

End Namespace
