' Layout family Relatorios.Common.SubProfessoresDisciplinas: the report view and the data types its callers fill.

Namespace Relatorios.Common.SubProfessoresDisciplinas

    Public Class DisciplinaProfessor

        Public Property Disciplina As Object
        Public Property Professor As String
    End Class

End Namespace
