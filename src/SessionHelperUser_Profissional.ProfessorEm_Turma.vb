Partial Public Class SessionHelperUser_Profissional
  ''' <summary>
  ''' Not cached: each read asks turma_ser again about this class and teacher.
  ''' </summary>
  Public ReadOnly Property ProfessorEm_Turma(id_turma As Integer, idprofessor As Integer) As Boolean
    Get
      Return turma_ser.VerificaProfessorEmTurma(id_turma, idprofessor)
    End Get
  End Property
End Class
