Namespace InovarServices.DALDTOs

    ''' <summary>
    ''' The course of a class with the school years it spans for the class: from the year the class's
    ''' cohort started the course (the class's school year minus the years already done, by the
    ''' class's year of the course) to the last (that start plus the course's duration, curso.duracao).
    ''' </summary>
    Partial Public Class DTOCursoTurma
        Inherits InovarServices.EnsinoBasico.DTOCurso

        Public Property PK_Turma As Integer
        Public Property AnoLectivoInicio As Integer
        Public Property AnoLectivoTermo As Integer

        ''' <summary>The course of a class; an empty one (no course) when it has none.</summary>
        Public Shared Function DaCursoDaTurma(pkTurma As Integer) As DTOCursoTurma
            Dim c As New DTOCursoTurma With {.PK_Turma = pkTurma}
            Dim dt = Db.Q("SELECT c.pk_curso, coalesce(c.nome, '') AS nome, coalesce(c.codigo_interno, 0) AS codigo_interno, coalesce(c.decretolei, '') AS decretolei, " &
                          "coalesce(c.fk_nivelensino, 0) AS fk_nivelensino, coalesce(t.anolectivo, 0) AS anolectivo, greatest(coalesce(c.duracao, 1), 1) AS duracao, " &
                          "greatest(coalesce(t.anocurso, 1), 1) AS anocurso FROM turma t JOIN curso c ON c.pk_curso = t.fk_curso WHERE t.pk_turma = @t", "t", pkTurma)
            If dt.Rows.Count = 0 Then Return c
            Dim r = dt.Rows(0)
            c.PK_Curso = Db.I(r, "pk_curso")
            c.Nome = Db.Str(r, "nome")
            c.CodigoInterno = Db.I(r, "codigo_interno")
            c.DecretoLei = Db.Str(r, "decretolei")
            c.FK_NivelEnsino = Db.I(r, "fk_nivelensino")
            c.AnoLectivoInicio = Db.I(r, "anolectivo") - (Db.I(r, "anocurso") - 1)
            c.AnoLectivoTermo = c.AnoLectivoInicio + Db.I(r, "duracao") - 1
            Return c
        End Function
    End Class

End Namespace
