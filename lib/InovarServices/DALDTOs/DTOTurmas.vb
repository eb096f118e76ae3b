Namespace InovarServices.DALDTOs

    Partial Public Class DTOTurmas
        Public Property TurmaFinanciadaPOPH As Boolean
        Public Property FK_Curso As Integer
        Public Property FK_DirectorTurma As Integer
        Public Property NomeCurso As String
        Public Property NomeDirectorTurma As String
        ''' <summary>
        ''' FK_AnoCurricular is a separate key from FK_Ano; the constructor fills each from its own
        ''' argument and never derives one from the other.
        ''' </summary>
        Public Property FK_AnoCurricular As Integer

        ''' <summary>A class with all its fields, as the class pickers list it.</summary>
        Public Sub New(pkTurma As Integer, fkAno As Integer, anoLectivo As Integer, nomeTurma As String, anoEscolar As String, nomeAnoEscolarFinal As String,
                       nomeEscola As String, turmaFinanciadaPOPH As Boolean, fkNivelEnsino As Integer, idQuestionarioCaracterizacao As String,
                       fkEscolaAgrupamento As Integer, fkCurso As Integer, fkDirectorTurma As Integer, nomeCurso As String, nomeDirectorTurma As String,
                       fkAnoCurricular As Integer, modalidade As ModalidadeDeEnsino)
            ' The constructor takes the fields in a different order from their declarations, so
            ' callers must follow the parameter list exactly; the two name strings and both keys
            ' sit next to each other and are easy to swap.
            Me.PK_Turma = pkTurma
            Me.FK_Ano = fkAno
            Me.AnoLectivo = anoLectivo
            Me.NomeTurma = nomeTurma
            Me.AnoEscolar = anoEscolar
            Me.NomeAnoEscolarFinal = nomeAnoEscolarFinal
            Me.NomeEscola = nomeEscola
            Me.TurmaFinanciadaPOPH = turmaFinanciadaPOPH
            Me.FK_NivelEnsino = fkNivelEnsino
            Me.IDQuestionarioCaracterizacao = idQuestionarioCaracterizacao
            Me.FK_EscolaAgrupamento = fkEscolaAgrupamento
            Me.FK_Curso = fkCurso
            Me.FK_DirectorTurma = fkDirectorTurma
            Me.NomeCurso = nomeCurso
            Me.NomeDirectorTurma = nomeDirectorTurma
            Me.FK_AnoCurricular = fkAnoCurricular
            ' ModalidadeEnsino_ and the fields set before FK_Curso are declared in the other
            ' Partial DTOTurmas declaration in DTOsComuns.vb.
            Me.ModalidadeEnsino_ = modalidade
        End Sub
    End Class

End Namespace
