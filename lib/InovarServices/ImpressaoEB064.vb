Namespace InovarServices.GLOBAL_

    Partial Public Class Entidade
        ''' <summary>The student's key (the same as IdAluno).</summary>
        Public ReadOnly Property PK_Alunos As Integer
            Get
                Return IdAluno
            End Get
        End Property
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The notice to a pupil's guardian of his absences (EB064).</summary>
    Partial Public Class EB064

        ''' <summary>
        ''' The absences of the enrolment given, per subject of its class, from the start of the
        ''' school year (1 September) to the date given: Disciplina, Justificadas, Injustificadas,
        ''' Total and Limite, the limit of unjustified absences being twice the subject's weekly
        ''' lesson times (matrizcurricular.cargahorariasemanal of the class's curricular offer), the
        ''' same rule in the Azores (acores) and for the manual CEF limits (usaMXCEFManual). With calculaPelasHoras the
        ''' counts and the limit are in hours (lesson times by the school year's minutes per
        ''' lesson, anolectivo.minutostempolectivo). Only subjects with absences are listed.
        ''' </summary>
        Public Function Listar(pkTurma As Integer, pkAluno As Integer, pkMatricula As Integer, data As Date, anoLectivo As Integer, acores As Boolean,
                               calculaPelasHoras As Boolean, usaMXCEFManual As Boolean) As DataTable
            Dim minutos = Db.Int("SELECT minutostempolectivo FROM anolectivo WHERE ano = @a AND minutostempolectivo > 0 ORDER BY activo DESC LIMIT 1", "a", anoLectivo)
            Dim fator As Decimal = If(calculaPelasHoras AndAlso minutos > 0, minutos / 60D, 1D)
            Const multiplo As Integer = 2
            Dim mat = If(pkMatricula <> 0, pkMatricula, Db.Int("SELECT pk_matricula FROM matricula WHERE fk_aluno = @a AND fk_turma = @t ORDER BY pk_matricula DESC LIMIT 1", "a", pkAluno, "t", pkTurma))
            Dim dt As New DataTable("Faltas")
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Justificadas", GetType(Decimal))
            dt.Columns.Add("Injustificadas", GetType(Decimal))
            dt.Columns.Add("Total", GetType(Decimal))
            dt.Columns.Add("Limite", GetType(Decimal))
            For Each r As DataRow In Db.Q("SELECT coalesce(d.nomeextenso, '') AS disciplina, coalesce((SELECT max(mc.cargahorariasemanal) FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                                          "WHERE oc.fk_turma = @t AND mc.fk_disciplina = d.pk_disciplina), 0) AS semanal, " &
                                          "coalesce(sum(coalesce(f.tempos, 1)) FILTER (WHERE coalesce(f.justificada, false)), 0) AS just, " &
                                          "coalesce(sum(coalesce(f.tempos, 1)) FILTER (WHERE NOT coalesce(f.justificada, false)), 0) AS injust " &
                                          "FROM faltaaluno f JOIN disciplina d ON d.pk_disciplina = f.fk_disciplina " &
                                          "WHERE f.fk_matricula = @m AND f.data BETWEEN @i AND @f GROUP BY d.pk_disciplina, d.nomeextenso ORDER BY d.nomeextenso",
                                          "t", pkTurma, "m", mat, "i", If(anoLectivo > 0, New Date(anoLectivo, 9, 1), Date.MinValue), "f", data.Date).Rows
                Dim j = CDec(r("just")) * fator, inj = CDec(r("injust")) * fator
                dt.Rows.Add(Db.Str(r, "disciplina"), Math.Round(j, 1), Math.Round(inj, 1), Math.Round(j + inj, 1), Math.Round(CDec(r("semanal")) * multiplo * fator, 1))
            Next
            Return dt
        End Function

    End Class

End Namespace
