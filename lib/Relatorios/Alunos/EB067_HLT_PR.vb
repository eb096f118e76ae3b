' Layout family Relatorios.Alunos.EB067_HLT_PR: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB067_HLT_PR

    ''' <summary>
    ''' Horario and ProfessoresDisciplinas are auto-properties with no initializer. On a new Formula
    ''' they are Nothing, so a caller must assign a list before adding items to it. DiretorTurma and
    ''' Turma are Object, and the two Booleans start False.
    ''' </summary>
    Public Class Formula

        Public Property AnoEscolar As String
        Public Property AnoLetivo As String
        Public Property ComFinanciamento As Boolean
        Public Property DiretorTurma As Object
        Public Property Ensino As String
        Public Property FromConsulta As Boolean
        Public Property Horario As System.Collections.Generic.List(Of Global.Relatorios.Common.SubHorario.DiaHorario)
        Public Property ProfessoresDisciplinas As System.Collections.Generic.List(Of Global.Relatorios.Common.SubProfessoresDisciplinas.DisciplinaProfessor)
        Public Property Turma As Object
    End Class

End Namespace
