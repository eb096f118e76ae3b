Namespace InovarDal.IdentOrmModel

    Partial Public Class CriteriosSemestre

        ''' <summary>The subject and module a set of criteria belongs to.</summary>
        <Serializable>
        Public Class DisciplinaModuloCriterios
            Public Property IdDisciplina As Integer
            Public Property IdModulo As Integer
        End Class

        Partial Public Class AnosCriteriosAvaliacaoSemestres
            ''' <summary>The school period (semester) the criteria are for; 0 for every period.</summary>
            Public Property IDPeriodoLetivo As Integer
            ''' <summary>The subject's key (the same as Disciplina).</summary>
            Public Property IDDisciplina As Integer
            ''' <summary>The subject's key in the curricular year (the same as Disciplina).</summary>
            Public Property IDDisciplinaAno As Integer
            Public Property DisciplinaModulo As New DisciplinaModuloCriterios
        End Class

    End Class

End Namespace
