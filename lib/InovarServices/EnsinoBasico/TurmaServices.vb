Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    ''' <summary>Classes of the regular teaching (table turma).</summary>
    Partial Public Class TurmaService

        Friend Const SelectTurmas As String =
            "SELECT t.pk_turma, t.designacao AS nome, t.fk_ano, t.anolectivo, t.fk_escola, t.fk_nivelensino, " &
            "coalesce(a.designacao, '') AS nomeano, coalesce(e.nomeescola, '') AS nomeescola " &
            "FROM turma t LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano LEFT JOIN escola e ON e.pk_escola = t.fk_escola "

        Friend Shared Function ToDTO(r As DataRow) As DTOTurmas
            Return New DTOTurmas With {
                .PK_Turma = Db.I(r, "pk_turma"),
                .NomeTurma = Db.Str(r, "nome"),
                .FK_Ano = Db.I(r, "fk_ano"),
                .AnoLectivo = Db.I(r, "anolectivo"),
                .FK_EscolaAgrupamento = Db.I(r, "fk_escola"),
                .FK_NivelEnsino = Db.I(r, "fk_nivelensino"),
                .AnoEscolar = Db.Str(r, "nomeano"),
                .NomeAnoEscolarFinal = Db.Str(r, "nomeano"),
                .NomeEscola = Db.Str(r, "nomeescola"),
                .AppItem_ = InovarMais.Core.Shared.AppItem.EnsinoBasico,
                .ModalidadeEnsino_ = ModalidadeDeEnsino.Regular}
        End Function

        ''' <summary>The keys of the classes of a school year (by its calendar year).</summary>
        Public Function Get_PKsTurmaAnoLectivo(anoLectivo As Integer) As List(Of Integer)
            Return Db.Ints("SELECT pk_turma FROM turma WHERE anolectivo = @a ORDER BY pk_turma", "a", anoLectivo)
        End Function

        ''' <summary>The classes of a school in a school year, by year and name.</summary>
        Public Function DaListaTurmas(idEscola As Integer, anoLectivo As Integer) As List(Of DTOTurmas)
            Return Db.Q(SelectTurmas & "WHERE t.fk_escola = @e AND t.anolectivo = @a ORDER BY t.fk_ano, t.designacao", "e", idEscola, "a", anoLectivo) _
                .Rows.Cast(Of DataRow)().Select(AddressOf ToDTO).ToList()
        End Function

        ''' <summary>The school year (grade) of a class; 0 when the class does not exist.</summary>
        Public Function GetFKAnoDaTurma(pkTurma As Integer) As Integer
            Return Db.Int("SELECT fk_ano FROM turma WHERE pk_turma = @t", "t", pkTurma)
        End Function

    End Class

    ''' <summary>Levels, teachers and times of the classes.</summary>
    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>Every level, flagged True for those in niveis.</summary>
        Friend Shared Function MapaNiveis(niveis As IEnumerable(Of Integer)) As Dictionary(Of NivelEnsino, Boolean)
            Dim conj = New HashSet(Of Integer)(niveis)
            Dim dc As New Dictionary(Of NivelEnsino, Boolean)
            For Each n As NivelEnsino In [Enum].GetValues(GetType(NivelEnsino)).Cast(Of NivelEnsino)().Distinct()
                dc(n) = conj.Contains(CInt(n))
            Next
            Return dc
        End Function

        Private Const NiveisDaTurma As String =
            "SELECT t.fk_nivelensino FROM turma t WHERE t.pk_turma = @t AND t.fk_nivelensino IS NOT NULL " &
            "UNION SELECT na.fk_nivelensino FROM turma t JOIN nivelensinoano na ON na.fk_ano = t.fk_ano WHERE t.pk_turma = @t"

        ''' <summary>The levels a class belongs to: its own level and those of its school year.</summary>
        Public Function VerificaAnoTurmaPelaTurma(pkTurma As Integer) As Dictionary(Of NivelEnsino, Boolean)
            Return MapaNiveis(Db.Ints(NiveisDaTurma, "t", pkTurma))
        End Function

        ''' <summary>The levels of each class given.</summary>
        Public Function VerificaAnoTurmaPelasTurmas(pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, Dictionary(Of NivelEnsino, Boolean))
            Dim dc As New Dictionary(Of Integer, Dictionary(Of NivelEnsino, Boolean))
            For Each pk In If(pksTurma, Enumerable.Empty(Of Integer)()).Distinct()
                dc(pk) = VerificaAnoTurmaPelaTurma(pk)
            Next
            Return dc
        End Function

        ''' <summary>The levels of the class of an enrolment.</summary>
        Public Function VerificaNivelPelaMatricula(pkMatricula As Integer) As Dictionary(Of NivelEnsino, Boolean)
            Return VerificaAnoTurmaPelaTurma(Db.Int("SELECT fk_turma FROM matricula WHERE pk_matricula = @m", "m", pkMatricula))
        End Function

        ''' <summary>The levels of a school year (grade).</summary>
        Public Function VerificaNivelPeloAno(pkAno As Integer) As Dictionary(Of NivelEnsino, Boolean)
            Return MapaNiveis(Db.Ints("SELECT fk_nivelensino FROM nivelensinoano WHERE fk_ano = @a", "a", pkAno))
        End Function

        ''' <summary>True when the class is financed by the European Social Fund (POPH).</summary>
        Public Function CheckTurmaFinanciadaPOPH(pkTurma As Integer) As Boolean
            Dim o = Db.S("SELECT financiadapoph FROM turma WHERE pk_turma = @t", "t", pkTurma)
            Return o IsNot Nothing AndAlso CBool(o)
        End Function

        ''' <summary>The name of the class director (DT) of a class; "" when it has none.</summary>
        Public Function DaNomeDT(pkTurma As Integer) As String
            Dim o = Db.S("SELECT p.nome FROM turma t JOIN professor p ON p.pk_professor = t.fk_professordirectorturma WHERE t.pk_turma = @t", "t", pkTurma)
            Return If(o Is Nothing, "", CStr(o))
        End Function

        ''' <summary>The lesson times of a class (table tempolectivoturma), in order.</summary>
        Public Function DaTemposLectivosTurma(pkTurma As Integer, apenasActivos As Boolean) As List(Of DTOTempoLectivoTurma)
            Return Db.Q("SELECT pk_tempolectivoturma, tempo, horainicio, horatermo, activo FROM tempolectivoturma " &
                        "WHERE fk_turma = @t AND (NOT @s OR activo) ORDER BY horainicio, tempo", "t", pkTurma, "s", apenasActivos) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOTempoLectivoTurma With {
                    .PK_TempoLectivoTurma = Db.I(r, "pk_tempolectivoturma"),
                    .Tempo = Db.Str(r, "tempo"),
                    .HoraInicio = Db.Str(r, "horainicio"),
                    .HoraTermo = Db.Str(r, "horatermo")}).ToList()
        End Function

        ''' <summary>The meeting moments of the calendar (table calendariomomento).</summary>
        Public Function DaListaMomentos() As List(Of DTOCalendarioMomento)
            Return Db.Q("SELECT pk_calendariomomento, designacao FROM calendariomomento ORDER BY ordem, pk_calendariomomento") _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOCalendarioMomento With {
                    .Pk_CalendarioMomento = Db.I(r, "pk_calendariomomento"),
                    .Designacao = Db.Str(r, "designacao")}).ToList()
        End Function

        ''' <summary>
        ''' The date after which the grade proposals of each term are locked for a class (periods
        ''' 1 to 3; Nothing when not set).
        ''' </summary>
        Public Function DaDatasBloqueamentoPropostasAvaliacao(pkTurma As Integer) As Dictionary(Of Integer, Date?)
            Dim dc As New Dictionary(Of Integer, Date?) From {{1, Nothing}, {2, Nothing}, {3, Nothing}}
            For Each r As DataRow In Db.Q("SELECT periodo, databloqueio FROM bloqueiopropostasturma WHERE fk_turma = @t", "t", pkTurma).Rows
                dc(Db.I(r, "periodo")) = Db.DN(r, "databloqueio")
            Next
            Return dc
        End Function

        ''' <summary>Removes the links of a teacher (or of the teacher of a user) to classes.</summary>
        Public Sub ApagaLigacaoPeloUtilizadorOuProfessor(pkProfessor As Integer, pkUtilizador As Integer)
            If pkProfessor = 0 AndAlso pkUtilizador <> 0 Then
                pkProfessor = Db.Int("SELECT fk_professor FROM ligacaoutilizadorprofessor WHERE fk_utilizador = @u", "u", pkUtilizador)
            End If
            If pkProfessor = 0 Then Return
            Db.X("DELETE FROM ligacaoprofessorturma WHERE fk_professor = @p", "p", pkProfessor)
        End Sub

    End Class

    ''' <summary>Enrolments of the regular teaching (table matricula).</summary>
    Partial Public Class MatriculaService

        ''' <summary>Situation of an enrolment (fk_situacaodamatricula).</summary>
        Public Enum SituacaoRematricula
            Matricula = 1
            Transferencia = 2
            Anulada = 3
            Concluida = 4
        End Enum

        ''' <summary>What an enrolment covers.</summary>
        Public Enum SituacaoMatricula
            Normal = 1
            Disciplina = 2
        End Enum

        Partial Public Class MatriculaAlunoCurso
            Public Property fkMatricula As Integer
            Public Property fkAluno As Integer
            Public Property fkCurso As Integer
            Public Property fkTurma As Integer
        End Class

        Partial Public Class MatriculaAlunoCursoTurma
            Public Property fkMatricula As Integer
            Public Property fkCurso As Integer
            Public Property NomeCurso As String
            Public Property fkTurma As Integer
            Public Property NomeTurma As String
            Public Property AnoLectivo As Integer
            Public Property fkSituacao As Integer
            Public Property fkNivelEnsino As Integer
            Public Property DataSituacao As Date
        End Class

        ''' <summary>Every class the student was ever enrolled in.</summary>
        Public Function ListarTurmasDoAluno(pkAluno As Integer) As List(Of Integer)
            Return Db.Ints("SELECT DISTINCT fk_turma FROM matricula WHERE fk_aluno = @a AND fk_turma IS NOT NULL", "a", pkAluno)
        End Function

        ''' <summary>The classes the student is enrolled in during a school year.</summary>
        Public Function ListarTurmasDoAlunoNoAnoLectivo(pkAluno As Integer, anoLectivo As Integer) As List(Of Integer)
            Return Db.Ints("SELECT DISTINCT m.fk_turma FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = @a AND t.anolectivo = @y", "a", pkAluno, "y", anoLectivo)
        End Function

        Public Function Get_PKTurma(pkMatricula As Integer) As Integer
            Return Db.Int("SELECT fk_turma FROM matricula WHERE pk_matricula = @m", "m", pkMatricula)
        End Function

        ''' <summary>The student, course and class of an enrolment.</summary>
        Public Function GetAlunoCurso(pkMatricula As Integer) As MatriculaAlunoCurso
            Dim dt = Db.Q("SELECT m.pk_matricula, m.fk_aluno, m.fk_turma, coalesce(t.fk_curso, 0) AS fk_curso FROM matricula m LEFT JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.pk_matricula = @m", "m", pkMatricula)
            Dim res As New MatriculaAlunoCurso
            If dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                res.fkMatricula = Db.I(r, "pk_matricula")
                res.fkAluno = Db.I(r, "fk_aluno")
                res.fkTurma = Db.I(r, "fk_turma")
                res.fkCurso = Db.I(r, "fk_curso")
            End If
            Return res
        End Function

        ''' <summary>Every enrolment of the student in a course, with its class and situation.</summary>
        Public Function GetCursosDoAluno(pkAluno As Integer) As List(Of MatriculaAlunoCursoTurma)
            Return Db.Q("SELECT m.pk_matricula, m.fk_situacaodamatricula, m.datasituacao, t.pk_turma, t.designacao AS nometurma, t.anolectivo, t.fk_nivelensino, c.pk_curso, c.nome AS nomecurso " &
                        "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma JOIN curso c ON c.pk_curso = t.fk_curso " &
                        "WHERE m.fk_aluno = @a ORDER BY t.anolectivo, c.nome", "a", pkAluno) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New MatriculaAlunoCursoTurma With {
                    .fkMatricula = Db.I(r, "pk_matricula"),
                    .fkSituacao = Db.I(r, "fk_situacaodamatricula"),
                    .fkTurma = Db.I(r, "pk_turma"),
                    .NomeTurma = Db.Str(r, "nometurma"),
                    .AnoLectivo = Db.I(r, "anolectivo"),
                    .fkNivelEnsino = Db.I(r, "fk_nivelensino"),
                    .fkCurso = Db.I(r, "pk_curso"),
                    .NomeCurso = Db.Str(r, "nomecurso"),
                    .DataSituacao = Db.D(r, "datasituacao")}).ToList()
        End Function

    End Class

    Partial Public Class MatriculasNovoLayoutService

        ''' <summary>True when the enrolment belongs to the PIEF programme.</summary>
        Public Function CheckAlunoPIEF(pkMatricula As Integer) As Boolean
            Dim o = Db.S("SELECT pief FROM matricula WHERE pk_matricula = @m", "m", pkMatricula)
            Return o IsNot Nothing AndAlso CBool(o)
        End Function

    End Class

End Namespace
