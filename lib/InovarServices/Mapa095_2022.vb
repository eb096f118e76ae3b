Namespace InovarServices.EnsinoBasico

    ''' <summary>The data of the certificate of the 3rd cycle (map 095, 2022 model).</summary>
    Public Class EB222Dto
        ''' <summary>One row per subject: Pk_Disciplina, Disciplina, CIF (internal final grade), CE (exam grade) and CFD (final grade).</summary>
        Public Property DT As DataTable
        ''' <summary>Whether the student did the 7th, 8th and 9th years (all of the cycle) at the school.</summary>
        Public Property FezNivelEnsinoTodo As Boolean
        ''' <summary>The school year the cycle was concluded (that of the 9th year); 0 when unknown.</summary>
        Public Property AnoLectivoConclusao As Integer
        Public Property AnoLetivo7Ano As Integer
        Public Property AnoLetivo8Ano As Integer
        Public Property AnoLetivo9Ano As Integer
    End Class

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The certificate of the 3rd cycle (map 095, 2022) of an enrolment: for each subject of
        ''' its class, the internal final grade (the 3rd term's), the national exam grade and the
        ''' final grade (the exam's final grade when there is one, else the internal one); and the
        ''' school years of the student's 7th, 8th and 9th years.
        ''' </summary>
        Public Function ImprimirMapa095_2022(idMatricula As Integer, idEscola As Integer, isCEF As Boolean) As EB222Dto
            Dim res As New EB222Dto
            Dim dt As New DataTable("Mapa095")
            dt.Columns.Add("Pk_Disciplina", GetType(Integer))
            For Each c In {"Disciplina", "CIF", "CE", "CFD"}
                dt.Columns.Add(c, GetType(String))
            Next
            res.DT = dt
            Dim mt = Db.Q("SELECT m.fk_aluno, m.fk_turma, coalesce(t.anolectivo, 0) AS anolectivo FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.pk_matricula = @m", "m", idMatricula)
            If mt.Rows.Count = 0 Then Return res
            Dim mr = mt.Rows(0)
            Dim idAluno = Db.I(mr, "fk_aluno")
            Dim anos = Db.Q("SELECT substring(a.designacao FROM '^[0-9]+')::int AS ano, max(t.anolectivo) AS anolectivo FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                            "JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) WHERE m.fk_aluno = @a AND a.designacao ~ '^[789]([^0-9]|$)' GROUP BY 1", "a", idAluno)
            For Each r As DataRow In anos.Rows
                Select Case Db.I(r, "ano")
                    Case 7 : res.AnoLetivo7Ano = Db.I(r, "anolectivo")
                    Case 8 : res.AnoLetivo8Ano = Db.I(r, "anolectivo")
                    Case 9 : res.AnoLetivo9Ano = Db.I(r, "anolectivo")
                End Select
            Next
            res.AnoLectivoConclusao = If(res.AnoLetivo9Ano > 0, res.AnoLetivo9Ano, Db.I(mr, "anolectivo"))
            res.FezNivelEnsinoTodo = res.AnoLetivo7Ano > 0 AndAlso res.AnoLetivo8Ano > 0 AndAlso res.AnoLetivo9Ano > 0
            Dim notas = Impressao.PautaTurma.Notas(0, 3, 0, False, idMatricula)
            For Each d As DataRow In Db.Q("SELECT d.pk_disciplina, coalesce(d.nomeextenso, '') AS nome, " &
                                          "(SELECT coalesce(p.nota, '') FROM provaexame p WHERE p.fk_matricula = @m AND p.fk_disciplina = d.pk_disciplina ORDER BY p.fase DESC LIMIT 1) AS ce, " &
                                          "(SELECT coalesce(p.cf, '') FROM provaexame p WHERE p.fk_matricula = @m AND p.fk_disciplina = d.pk_disciplina ORDER BY p.fase DESC LIMIT 1) AS cf " &
                                          "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                                          "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE oc.fk_turma = @t GROUP BY d.pk_disciplina, d.nomeextenso ORDER BY min(coalesce(mc.ordem, 0)), 2",
                                          "m", idMatricula, "t", Db.I(mr, "fk_turma")).Rows
                Dim k = Impressao.PautaTurma.Chave(idMatricula, Db.I(d, "pk_disciplina"))
                Dim cif = If(notas.ContainsKey(k), notas(k), "")
                Dim ce = Db.Str(d, "ce")
                Dim cfd = If(Db.Str(d, "cf") <> "", Db.Str(d, "cf"), cif)
                dt.Rows.Add(Db.I(d, "pk_disciplina"), Db.Str(d, "nome"), If(cif = "", "--", cif), If(ce = "", "--", ce), If(cfd = "", "--", cfd))
            Next
            Return res
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    Partial Public Class DTOMoradaNaturalidadeAluno
        ''' <summary>The student's address as text.</summary>
        Public Shared Widening Operator CType(d As DTOMoradaNaturalidadeAluno) As String
            Return If(d Is Nothing, "", d.Morada)
        End Operator
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Habilitacao.DTO

    Partial Public Class CEF_4eCFC
        ''' <summary>The date of the diploma (dd-MM-yyyy); empty when none.</summary>
        Public Property DataDiploma As String = ""
    End Class

End Namespace
