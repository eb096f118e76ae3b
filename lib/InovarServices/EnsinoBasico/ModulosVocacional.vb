Namespace InovarServices.EnsinoBasico

    ''' <summary>The situation of a module assessment (column fk_situacao of avaliacaomodulovocacional).</summary>
    Public Enum FKSituacaoAvaliacao
        Activa = 1
    End Enum

End Namespace

Namespace InovarServices.EnsinoBasico.Vocacional.DTO

    ''' <summary>A module of the subject of an enrolment line, with the student's assessment in it.</summary>
    Partial Public Class ModuloAlunoDisciplina
        Public Property PK_Modulo As Integer
        Public Property NumeroModuloVocacional As Integer
        Public Property CodigoModulo As String = ""
        Public Property ModuloVocacional As String = ""
        Public Property CargaHorariaModulo As Double
        Public Property OrdemModulo As Integer
        Public Property Nota As String = ""
        Public Property FK_Situacao As Integer
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Vocacional

    Partial Public Class MatriculaService

        ''' <summary>
        ''' The modules of the subject of an enrolment line (linhamatricula, through its shift offer),
        ''' by number, each with its hours (distribuicaomodulomatriz) and the student's latest
        ''' assessment (avaliacaomodulovocacional) and its situation; modules without an assessment come
        ''' as active with no grade, unless soComNota.
        ''' </summary>
        Public Function ListarModulosENotasDoAlunoEDisciplina(pkLinhaMatricula As Integer, soComNota As Boolean) As List(Of DTO.ModuloAlunoDisciplina)
            Dim dt = Db.Q("SELECT mm.pk_modulomatrizcurricular, coalesce(mm.numero, 0) AS numero, coalesce(mm.cod, '') AS cod, coalesce(mm.designacao, '') AS designacao, " &
                          "coalesce((SELECT sum(dm.cargahoraria) FROM distribuicaomodulomatriz dm WHERE dm.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular), 0) AS carga, " &
                          "av.nota, coalesce(av.fk_situacao, 1) AS situacao FROM linhamatricula lm JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno " &
                          "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular JOIN modulomatrizcurricular mm ON mm.fk_matrizcurricular = oc.fk_matrizcurricular " &
                          "LEFT JOIN LATERAL (SELECT a.nota, a.fk_situacao FROM avaliacaomodulovocacional a WHERE a.fk_matricula = lm.fk_matricula " &
                          "AND a.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular ORDER BY a.data DESC NULLS LAST, a.pk_avaliacaomodulovocacional DESC LIMIT 1) av ON true " &
                          "WHERE lm.pk_linhamatricula = @l AND (NOT @n OR coalesce(av.nota, '') <> '') ORDER BY coalesce(mm.numero, 0), mm.pk_modulomatrizcurricular",
                          "l", pkLinhaMatricula, "n", soComNota)
            Dim ordem = 0
            Dim l As New List(Of DTO.ModuloAlunoDisciplina)
            For Each r As DataRow In dt.Rows
                ordem += 1
                l.Add(New DTO.ModuloAlunoDisciplina With {
                    .PK_Modulo = Db.I(r, "pk_modulomatrizcurricular"),
                    .NumeroModuloVocacional = Db.I(r, "numero"),
                    .CodigoModulo = Db.Str(r, "cod"),
                    .ModuloVocacional = Db.Str(r, "designacao"),
                    .CargaHorariaModulo = CDbl(r("carga")),
                    .OrdemModulo = ordem,
                    .Nota = Db.Str(r, "nota").Trim(),
                    .FK_Situacao = Db.I(r, "situacao")})
            Next
            Return l
        End Function

    End Class

End Namespace
