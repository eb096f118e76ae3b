' Answers whether a professor is class director or course director of a given class, asking the
' professional DAL's TurmaService on every lookup; the default property lets an instance be
' indexed directly.
Imports InovarProfissionalDAL
Public Class SessionHelperUser_Profissional
  ''' <summary>
  ''' Builds a new service on each access, so checks share no state.
  ''' </summary>
  Private ReadOnly Property turma_ser As InovarProfissionalDAL.DAL.TurmaService
    Get
      Return New InovarProfissionalDAL.DAL.TurmaService
    End Get
  End Property
  Default Public ReadOnly Property TipoUtilizadorProgramaDirectorTurma(id_turma As Integer, idprofessor As Integer) As Boolean
    Get
      Return turma_ser.VerificaDirectorTumaDaTurma(id_turma, idprofessor)
    End Get
  End Property
  Public ReadOnly Property TipoUtilizadorProgramaDirectorCurso(id_turma As Integer, idprofessor As Integer) As Boolean
    Get
      Return turma_ser.VerificaDirectorCursoDaTurma(id_turma, idprofessor)
    End Get
  End Property
End Class
