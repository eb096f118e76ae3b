Namespace RelatorioEstatisticoTurmaAtas
    ''' <summary>
    ''' Pairs one Aluno with a list of discipline names; nothing here fills or checks that list.
    ''' </summary>
    Public Class AlunoDisciplinas
        Public Property Aluno As Aluno

        Public Property Disciplinas As List(Of String)
    End Class

    Public Class Aluno
        Public Property Nome As String

        Public Property Processo As String

        Public Property Ordem As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies the student's Nome and Number into Nome and Processo.
        ''' </summary>
        Public Sub New(dw As DW.Entities.Student)
            Me.Nome = dw.Nome
            Me.Processo = dw.Number
            ' A pupil with no Matricula gets an Ordem of "0".
            Me.Ordem = If(dw.Matricula IsNot Nothing, dw.Matricula.Ordem, 0)
        End Sub

        ''' <summary>
        ''' Builds one Aluno per student in source order; an empty list gives an empty list, and
        ''' source must not be Nothing.
        ''' </summary>
        Public Shared Function FromDW(source As List(Of DW.Entities.Student)) As List(Of Aluno)
            Return source.Select(Function(x) New Aluno(x)).ToList
        End Function
    End Class
End Namespace
