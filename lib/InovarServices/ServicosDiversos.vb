Namespace InovarServices.EnsinoBasico

    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>The line of the class's curricular matrix that holds a subject; 0 when the class is not offered it.</summary>
        Public Function DaPKMatrizCurricular(pkTurma As Integer, pkDisciplina As Integer) As Integer
            Return Db.Int("SELECT mc.pk_matrizcurricular FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                          "WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d ORDER BY mc.pk_matrizcurricular LIMIT 1", "t", pkTurma, "d", pkDisciplina)
        End Function

    End Class

    Partial Public Class DTOMatriculaETurma

        Private _dataInicioContrato As Object
        Private _dataInicioContratoLida As Boolean

        ''' <summary>The start date of the training contract of the enrolment (matricula.datainiciocontrato), read when first asked for; Nothing when unset.</summary>
        Public Property DataInicioContrato As Object
            Get
                If Not _dataInicioContratoLida Then
                    _dataInicioContrato = Db.S("SELECT datainiciocontrato FROM matricula WHERE pk_matricula = @m", "m", Pk_Matricula)
                    _dataInicioContratoLida = True
                End If
                Return _dataInicioContrato
            End Get
            Set(value As Object)
                _dataInicioContrato = value
                _dataInicioContratoLida = True
            End Set
        End Property

    End Class

End Namespace

Namespace InovarServices.Semestres

    Partial Public Class MomentosAvaliacaoHelper

        ''' <summary>
        ''' True when a class is evaluated by semesters: its school uses semesters (escola.usasemestres)
        ''' from the school year anoinicialsemestres on, and the class's school year is not earlier.
        ''' </summary>
        Public Shared Function VerificaTurmaUsaSemestres(pkTurma As Integer) As Boolean
            Dim o = Db.S("SELECT coalesce(e.usasemestres, false) AND (e.anoinicialsemestres IS NULL OR t.anolectivo >= e.anoinicialsemestres) " &
                         "FROM turma t JOIN escola e ON e.pk_escola = t.fk_escola WHERE t.pk_turma = @t", "t", pkTurma)
            Return o IsNot Nothing AndAlso CBool(o)
        End Function

    End Class

End Namespace
