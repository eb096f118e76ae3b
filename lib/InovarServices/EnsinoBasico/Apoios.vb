Namespace InovarServices.EnsinoBasico

    Partial Public Class ApoiosService

        ''' <summary>The teachers (key, name) who give individual support to pupils in a school year.</summary>
        Public Function GetDocentesComAlunosEmApoio(anoLectivo As Integer) As Dictionary(Of Integer, String)
            Return Db.Q("SELECT DISTINCT p.pk_professor, coalesce(p.nome, '') AS nome FROM apoioindividual ai JOIN professor p ON p.pk_professor = ai.fk_professor " &
                        "WHERE ai.anolectivo = @a AND EXISTS (SELECT 1 FROM apoioindividualaluno aa WHERE aa.fk_apoioindividual = ai.pk_apoioindividual)", "a", anoLectivo) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_professor"), Function(r) Db.Str(r, "nome"))
        End Function

        ''' <summary>The classes (key, name with the year) that have pupils in individual support in a school year.</summary>
        Public Function GetTurmasComAlunosEmApoio(anoLectivo As Integer) As Dictionary(Of Integer, String)
            Dim ts As New TurmaService
            Return Db.Ints("SELECT DISTINCT m.fk_turma FROM apoioindividualaluno aa JOIN apoioindividual ai ON ai.pk_apoioindividual = aa.fk_apoioindividual " &
                           "JOIN matricula m ON m.pk_matricula = aa.fk_matricula WHERE ai.anolectivo = @a AND m.fk_turma IS NOT NULL", "a", anoLectivo) _
                .ToDictionary(Function(t) t, Function(t) ts.DaNomeTurmaComAno(t, True))
        End Function

        ''' <summary>True when the active school year has support seasons (epocaapoio) configured.</summary>
        Public Function TemEpocasConfiguradas() As Boolean
            Return Db.Int("SELECT count(*) FROM epocaapoio e WHERE e.anolectivo = (SELECT max(ano) FROM anolectivo WHERE activo)") > 0
        End Function

        ''' <summary>The support season that is active in the active school year (the latest started, when none is flagged); 0 when none.</summary>
        Public Function DaIDEpocaAtiva() As Integer
            Return Db.Int("SELECT e.pk_epocaapoio FROM epocaapoio e WHERE e.anolectivo = (SELECT max(ano) FROM anolectivo WHERE activo) " &
                          "ORDER BY coalesce(e.activa, false) DESC, (e.datainicio <= now()) DESC, e.datainicio DESC LIMIT 1")
        End Function

        ''' <summary>True when the support record (fichaapoio) has reports attached.</summary>
        Public Function TemRelatoriosApoio(pkFichaApoio As Integer) As Boolean
            Return Db.Int("SELECT count(*) FROM relatorioapoio WHERE fk_fichaapoio = @f", "f", pkFichaApoio) > 0
        End Function

    End Class

End Namespace
