' Converts DW records of students who reached absence limits into report objects. Each student is
' rebuilt as an Aluno, while the Faltas list is assigned by reference, not copied. FromDW applies
' this conversion to a whole list.
Imports DW

Namespace RelatorioEstatisticoTurmaAtas
    Public Class AtingiuLimitesFaltasAluno
        Public Property Aluno As Aluno

        Public Property Faltas As List(Of DW.AtingiuLimitesFaltas)

        Public Sub New()
        End Sub

        Public Sub New(dw As DW.AtingiuLimitesFaltasAluno)
            Me.Aluno = New Aluno(dw.Aluno)
            Me.Faltas = dw.Faltas
        End Sub

        Public Shared Function FromDW(source As List(Of DW.AtingiuLimitesFaltasAluno)) As List(Of AtingiuLimitesFaltasAluno)
            Return source.Select(Function(x) New AtingiuLimitesFaltasAluno(x)).ToList
        End Function
    End Class
End Namespace
