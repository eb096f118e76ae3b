Imports InovarDal.IdentOrmModel

Namespace InovarServices.Semestres

    ''' <summary>A pupil's grade proposal in one assessment moment.</summary>
    Partial Public Class DTOPropostaMomento
        Public Property IdMomento As Integer
        Public Property NotaProposta As String = ""
    End Class

    ''' <summary>A pupil of a subject with his grade proposals in the assessment moments asked for, in their order.</summary>
    Partial Public Class DTOAlunoPropostaAvaliacao
        Public Property PK_Aluno As Integer
        Public Property PK_Matricula As Integer
        Public Property Processo As Integer
        Public Property NumeroOrdem As Integer
        Public Property Nome As String = ""
        Public Property FK_SituacaoDaMatricula As Integer
        Public Property SituacaoDaMatricula As String = ""
        Public Property Situacao As String = ""
        Public Property Avaliacoes As New List(Of DTOPropostaMomento)
    End Class

    ''' <summary>The teachers' grade proposals (propostaavaliacao) of the semester or term moments.</summary>
    Public NotInheritable Class AvaliacaoPropostasService

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The pupils of the class in the subject of the curricular matrix line given (in the
        ''' shifts given, when any), each with his proposal, final or interim, in each moment given:
        ''' the proposal recorded for that moment (fk_organizacaoperiodo) or, when none is, the one
        ''' of the term of the moment's position (1, 2, ...). utilizador and ip name who asks; they
        ''' do not select anything.
        ''' </summary>
        Public Shared Function GetPropostas(intercalar As Boolean, pkTurma As Integer, idsOfertaTurno As List(Of Integer), pkMatrizCurricular As Integer,
                                            momentos As List(Of OrganizacaoPeriodo), utilizador As String, ip As String) As List(Of DTOAlunoPropostaAvaliacao)
            Dim turnos = Db.Arr(If(idsOfertaTurno, New List(Of Integer)))
            Dim alunos = Db.Q("SELECT DISTINCT ON (m.pk_matricula) m.pk_matricula, m.fk_aluno, coalesce(a.numeroprocesso, 0) AS processo, coalesce(m.numeroordemturma, 0) AS numero, coalesce(a.nome, '') AS nome, " &
                              "coalesce(m.fk_situacaodamatricula, 0) AS fk_situacao, coalesce(sm.descricao, '') AS situacaomatricula, coalesce(sl.descricao, '') AS situacao, mc.fk_disciplina " &
                              "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno LEFT JOIN situacaodamatricula sm ON sm.pk_situacaodamatricula = m.fk_situacaodamatricula " &
                              "JOIN linhamatricula lm ON lm.fk_matricula = m.pk_matricula JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno " &
                              "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                              "LEFT JOIN situacaomatricula sl ON sl.pk_situacaomatricula = lm.fk_situacaomatricula " &
                              "WHERE m.fk_turma = @t AND mc.pk_matrizcurricular = @mc AND (cardinality(@o) = 0 OR lm.fk_ofertaturno = ANY(@o)) ORDER BY m.pk_matricula",
                              "t", pkTurma, "mc", pkMatrizCurricular, "o", turnos).Rows.Cast(Of DataRow)().ToList()
            Dim ms = If(momentos, New List(Of OrganizacaoPeriodo))
            Dim res As New List(Of DTOAlunoPropostaAvaliacao)
            For Each r In alunos
                Dim a As New DTOAlunoPropostaAvaliacao With {
                    .PK_Aluno = Db.I(r, "fk_aluno"), .PK_Matricula = Db.I(r, "pk_matricula"), .Processo = Db.I(r, "processo"), .NumeroOrdem = Db.I(r, "numero"),
                    .Nome = Db.Str(r, "nome"), .FK_SituacaoDaMatricula = Db.I(r, "fk_situacao"), .SituacaoDaMatricula = Db.Str(r, "situacaomatricula"), .Situacao = Db.Str(r, "situacao")}
                For n = 0 To ms.Count - 1
                    Dim nota = Db.S("SELECT p.nota FROM propostaavaliacao p WHERE p.fk_matricula = @m AND p.fk_disciplina = @d AND coalesce(p.intercalar, false) = @i " &
                                    "AND (p.fk_organizacaoperiodo = @op OR (p.fk_organizacaoperiodo IS NULL AND p.periodo = @n)) ORDER BY p.fk_organizacaoperiodo NULLS LAST, p.pk_propostaavaliacao DESC LIMIT 1",
                                    "m", a.PK_Matricula, "d", Db.I(r, "fk_disciplina"), "i", intercalar, "op", ms(n).Id, "n", n + 1)
                    a.Avaliacoes.Add(New DTOPropostaMomento With {.IdMomento = ms(n).Id, .NotaProposta = If(nota Is Nothing, "", CStr(nota))})
                Next
                res.Add(a)
            Next
            Return res.OrderBy(Function(x) x.NumeroOrdem).ToList()
        End Function

    End Class

End Namespace
