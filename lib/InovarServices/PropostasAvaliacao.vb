Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>A pupil of a subject with his grade proposals of the three terms.</summary>
    Partial Public Class DTOAlunoPropostaAvaliacao
        ''' <summary>
        ''' The student's key (identaluno), taken from the enrolment.
        ''' </summary>
        Public Property PK_Aluno As Integer
        Public Property PK_Matricula As Integer
        Public Property Processo As Integer
        ''' <summary>
        ''' The student's number in the class, 0 when unset; the list returned is sorted by it.
        ''' </summary>
        Public Property NumeroOrdem As Integer
        Public Property Nome As String = ""
        ''' <summary>
        ''' The enrolment's situation key, 0 when none.
        ''' </summary>
        Public Property FK_SituacaoDaMatricula As Integer
        ''' <summary>The enrolment's situation (situacaodamatricula).</summary>
        Public Property SituacaoDaMatricula As String = ""
        ''' <summary>The situation of the pupil's line of the subject (situacaomatricula).</summary>
        Public Property Situacao As String = ""
        ''' <summary>
        ''' The three term proposals hold the newest proposal of each term, or empty when there is
        ''' none.
        ''' </summary>
        Public Property NotaProposta1Periodo As String = ""
        Public Property NotaProposta2Periodo As String = ""
        Public Property NotaProposta3Periodo As String = ""
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>
        ''' Each enrolment of the class having a line in an offer of the subject yields one row,
        ''' kept by DISTINCT ON even when several lines match. Each term's proposal is the one with
        ''' the highest key for that enrolment, subject, term and interim flag, where a null flag
        ''' counts as not interim.
        ''' </summary>
        Private Shared Function Propostas(pkTurma As Integer, idsOfertaTurno As List(Of Integer), pkDisciplina As Integer, intercalar As Boolean) As List(Of DTOAlunoPropostaAvaliacao)
            ' Nothing becomes an empty array, and an empty array makes cardinality(@o) zero, which
            ' lifts the shift filter.
            Dim turnos = Db.Arr(If(idsOfertaTurno, New List(Of Integer)))
            ' The rows are sorted in memory by class number; LINQ's OrderBy is stable, so equal
            ' numbers (such as several 0s, which sort first) stay in enrolment-key order.
            Return Db.Q("SELECT DISTINCT ON (m.pk_matricula) m.pk_matricula, m.fk_aluno, coalesce(a.numeroprocesso, 0) AS processo, coalesce(m.numeroordemturma, 0) AS numero, coalesce(a.nome, '') AS nome, " &
                        "coalesce(m.fk_situacaodamatricula, 0) AS fk_situacao, coalesce(sm.descricao, '') AS situacaomatricula, coalesce(sl.descricao, '') AS situacao, coalesce(lm.fk_situacaomatricula, 0) AS fk_situacaodisciplina, " &
                        "coalesce((SELECT p.nota FROM propostaavaliacao p WHERE p.fk_matricula = m.pk_matricula AND p.fk_disciplina = @d AND p.periodo = 1 AND coalesce(p.intercalar, false) = @i ORDER BY p.pk_propostaavaliacao DESC LIMIT 1), '') AS p1, " &
                        "coalesce((SELECT p.nota FROM propostaavaliacao p WHERE p.fk_matricula = m.pk_matricula AND p.fk_disciplina = @d AND p.periodo = 2 AND coalesce(p.intercalar, false) = @i ORDER BY p.pk_propostaavaliacao DESC LIMIT 1), '') AS p2, " &
                        "coalesce((SELECT p.nota FROM propostaavaliacao p WHERE p.fk_matricula = m.pk_matricula AND p.fk_disciplina = @d AND p.periodo = 3 AND coalesce(p.intercalar, false) = @i ORDER BY p.pk_propostaavaliacao DESC LIMIT 1), '') AS p3 " &
                        "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno LEFT JOIN situacaodamatricula sm ON sm.pk_situacaodamatricula = m.fk_situacaodamatricula " &
                        "JOIN linhamatricula lm ON lm.fk_matricula = m.pk_matricula JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno " &
                        "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                        "LEFT JOIN situacaomatricula sl ON sl.pk_situacaomatricula = lm.fk_situacaomatricula " &
                        "WHERE m.fk_turma = @t AND mc.fk_disciplina = @d AND (cardinality(@o) = 0 OR lm.fk_ofertaturno = ANY(@o)) ORDER BY m.pk_matricula",
                        "t", pkTurma, "d", pkDisciplina, "o", turnos, "i", intercalar) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunoPropostaAvaliacao With {
                    .PK_Aluno = Db.I(r, "fk_aluno"),
                    .PK_Matricula = Db.I(r, "pk_matricula"),
                    .Processo = Db.I(r, "processo"),
                    .NumeroOrdem = Db.I(r, "numero"),
                    .Nome = Db.Str(r, "nome"),
                    .FK_SituacaoDaMatricula = Db.I(r, "fk_situacao"),
                    .SituacaoDaMatricula = Db.Str(r, "situacaomatricula"),
                    .Situacao = Db.Str(r, "situacao"),
                    .FK_SituacaoDisciplina = Db.I(r, "fk_situacaodisciplina"), .PK_Disciplina = pkDisciplina,
                    .NotaProposta1Periodo = Db.Str(r, "p1"),
                    .NotaProposta2Periodo = Db.Str(r, "p2"),
                    .NotaProposta3Periodo = Db.Str(r, "p3")}).OrderBy(Function(x) x.NumeroOrdem).ToList()
        End Function

        ''' <summary>The pupils of a class in a subject (in the shifts given, when any) with the teacher's final grade proposals of each term (propostaavaliacao).</summary>
        Public Function DaListaDeAlunosComPropostasAvaliacao(pkTurma As Integer, idsOfertaTurno As List(Of Integer), pkDisciplina As Integer) As List(Of DTOAlunoPropostaAvaliacao)
            ' Passes False to read only the final (non-interim) proposals.
            Return Propostas(pkTurma, idsOfertaTurno, pkDisciplina, False)
        End Function

        ''' <summary>The same with the interim proposals of each term.</summary>
        Public Function DaListaDeAlunosComPropostasAvaliacaoIntercalar(pkTurma As Integer, idsOfertaTurno As List(Of Integer), pkDisciplina As Integer) As List(Of DTOAlunoPropostaAvaliacao)
            ' Passes True to read only the interim proposals.
            Return Propostas(pkTurma, idsOfertaTurno, pkDisciplina, True)
        End Function

    End Class

End Namespace
