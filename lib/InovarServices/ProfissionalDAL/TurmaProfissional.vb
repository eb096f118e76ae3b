Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    Partial Public Class TurmaService

        ''' <summary>The name of a professional class, with its year as the course offer names it.</summary>
        Public Function DaNomeDaTurma(idTurma As Integer) As String
            Return DaNomeDaTurma(idTurma, False)
        End Function

        ''' <summary>The subjects of a professional class (all of them, with or without shifts).</summary>
        Public Function DaListaDisciplinasTurma(idTurma As Integer) As List(Of DTODisciplinasTurma)
            Return DaListaDisciplinasTurma(idTurma, 1.0, False)
        End Function

    End Class

End Namespace
