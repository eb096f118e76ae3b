Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>A pupil of a class with the subjects (and shifts) he is enrolled in.</summary>
    Partial Public Class DTOAlunoParaSituacaoDisciplina
        ''' <summary>
        ''' Key of the pupil (matricula.fk_aluno) as DaListaSituacoesDisciplinasBasico fills it.
        ''' </summary>
        Public Property PK_Aluno As Integer
        Public Property PK_Matricula As Integer
        ''' <summary>
        ''' DaListaSituacoesDisciplinasBasico puts the same identaluno name in both Nome and
        ''' NomeAluno.
        ''' </summary>
        Public Property Nome As String = ""
        Public Property NomeAluno As String = ""
        Public Property NumeroAluno As Integer
        ''' <summary>The pupil's number in the class (same as NumeroAluno).</summary>
        Public Property Ordem As Integer
            Get
                ' Ordem holds no value of its own: it reads NumeroAluno.
                Return NumeroAluno
            End Get
            Set(value As Integer)
                ' Setting Ordem overwrites NumeroAluno, so the two can never differ.
                NumeroAluno = value
            End Set
        End Property
        Public Property NumeroProcesso As Integer
        Public Property FK_SituacaoMatricula As Integer
        ''' <summary>
        ''' Starts as an empty list, so it is never Nothing; DaListaSituacoesDisciplinasBasico
        ''' replaces it with the lines of the pupil's enrolment, which may be empty.
        ''' </summary>
        Public Property Disciplinas As New List(Of DTODisciplinaSituacaoAluno)
    End Class

    ''' <summary>A subject line of an enrolment (linhamatricula): the subject, its option group, the shift and the line's situation.</summary>
    Partial Public Class DTODisciplinaSituacaoAluno
        Public Property PK_Disciplina As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        ''' <summary>
        ''' 0 when the shift offer has no number.
        ''' </summary>
        Public Property NumeroTurno As Integer
        Public Property FK_OfertaTurno As Integer
        ''' <summary>
        ''' Situation of this subject line (linhamatricula.fk_situacaomatricula, 0 when null), apart
        ''' from the situation of the whole enrolment.
        ''' </summary>
        Public Property FK_Situacao As Integer
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>
        ''' The pupils of a class, each with the subject lines of his enrolment (subject, option
        ''' group, shift number: ofertaturno.numero, else 0), by process number (ordemProcesso) or
        ''' class number; soMatriculados keeps only the current enrolments (situation 1).
        ''' </summary>
        Public Function DaListaSituacoesDisciplinasBasico(pkTurma As Integer, ordemProcesso As Boolean, soMatriculados As Boolean) As List(Of DTOAlunoParaSituacaoDisciplina)
            ' With soMatriculados, an enrolment with no situation counts as situation 1 and is
            ' kept, while one in situation 2 is dropped. The ORDER BY text comes from one of two
            ' fixed strings, with the name breaking ties between equal numbers.
            Dim alunos = Db.Q("SELECT m.pk_matricula, m.fk_aluno, coalesce(m.numeroordemturma, 0) AS numero, coalesce(a.numeroprocesso, 0) AS processo, coalesce(a.nome, '') AS nome, " &
                              "coalesce(m.fk_situacaodamatricula, 0) AS situacao FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                              "WHERE m.fk_turma = @t AND (NOT @s OR coalesce(m.fk_situacaodamatricula, 1) = 1) ORDER BY " & If(ordemProcesso, "a.numeroprocesso, a.nome", "m.numeroordemturma, a.nome"),
                              "t", pkTurma, "s", soMatriculados)
            ' Reads the subject lines of the whole class in one query and groups them by enrolment
            ' key, so no pupil needs a query of his own. The inner join on ofertaturno drops any
            ' line without a shift offer.
            Dim linhas = Db.Q("SELECT lm.fk_matricula, mc.fk_disciplina, coalesce(mc.fk_grupoopcaodisciplinar, 0) AS fk_grupo, coalesce(ot.numero, 0) AS turno, ot.pk_ofertaturno, " &
                              "coalesce(lm.fk_situacaomatricula, 0) AS situacao FROM linhamatricula lm JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno " &
                              "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                              "JOIN matricula m ON m.pk_matricula = lm.fk_matricula WHERE m.fk_turma = @t", "t", pkTurma).Rows.Cast(Of DataRow)() _
                .ToLookup(Function(r) Db.I(r, "fk_matricula"))
            ' Keeps the order of the pupil query; an enrolment with no lines gets an empty
            ' sequence from the lookup, so its Disciplinas list is empty.
            Return alunos.Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunoParaSituacaoDisciplina With {
                .PK_Aluno = Db.I(r, "fk_aluno"),
                .PK_Matricula = Db.I(r, "pk_matricula"),
                .Nome = Db.Str(r, "nome"),
                .NomeAluno = Db.Str(r, "nome"),
                .NumeroAluno = Db.I(r, "numero"),
                .NumeroProcesso = Db.I(r, "processo"),
                .FK_SituacaoMatricula = Db.I(r, "situacao"),
                .Disciplinas = linhas(Db.I(r, "pk_matricula")).Select(Function(l) New DTODisciplinaSituacaoAluno With {
                    .PK_Disciplina = Db.I(l, "fk_disciplina"),
                    .FK_GrupoOpcaoDisciplinar = Db.I(l, "fk_grupo"),
                    .NumeroTurno = Db.I(l, "turno"),
                    .FK_OfertaTurno = Db.I(l, "pk_ofertaturno"),
                    .FK_Situacao = Db.I(l, "situacao")}).ToList()}).ToList()
        End Function

    End Class

End Namespace
