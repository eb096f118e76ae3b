Imports InovarServices.DALDTOs

Namespace InovarServices.GLOBAL_

    Partial Public Class EscolaService

        ''' <summary>The name of the school of a class, as printed (nomeimpressao, else nomeescola); "" when the class does not exist.</summary>
        Public Function DaNomeEscolaPelaTurma(pkTurma As Integer) As String
            Dim o = Db.S("SELECT coalesce(nullif(e.nomeimpressao, ''), e.nomeescola, '') FROM turma t JOIN escola e ON e.pk_escola = t.fk_escola WHERE t.pk_turma = @t", "t", pkTurma)
            Return If(o Is Nothing, "", CStr(o))
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class TurmaService

        Private Shared Function Texto(sqlText As String, ParamArray nv() As Object) As String
            Dim o = Db.S(sqlText, nv)
            Return If(o Is Nothing, "", CStr(o).Trim())
        End Function

        ''' <summary>The letter or name of a class (turma.designacao).</summary>
        Public Function DaDesignacaoTurma(pkTurma As Integer) As String
            Return Texto("SELECT designacao FROM turma WHERE pk_turma = @t", "t", pkTurma)
        End Function

        ''' <summary>The name of the school year (grade) of a class (nomeanoescolar.designacao).</summary>
        Public Function DaNomeAnoTurma(pkTurma As Integer) As String
            Return Texto("SELECT a.designacao FROM turma t JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano WHERE t.pk_turma = @t", "t", pkTurma)
        End Function

        ''' <summary>The year name written out for a class, e.g. "5.º Ano" (nomeextensoparaturma, else the year name).</summary>
        Public Function DaNomeAnoTurmaFormatado(pkTurma As Integer) As String
            Return Texto("SELECT coalesce(nullif(a.nomeextensoparaturma, ''), a.designacao) FROM turma t JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano WHERE t.pk_turma = @t", "t", pkTurma)
        End Function

        ''' <summary>
        ''' The class with its year in front, e.g. "5.º A" (short year name and letter); only the
        ''' letter without comAno.
        ''' </summary>
        Public Function DaNomeTurmaComAno(pkTurma As Integer, Optional comAno As Boolean = True) As String
            Dim dt = Db.Q("SELECT t.designacao, coalesce(nullif(a.nomeabreviadoparaturma, ''), a.designacao, '') AS ano FROM turma t " &
                          "LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano WHERE t.pk_turma = @t", "t", pkTurma)
            If dt.Rows.Count = 0 Then Return ""
            Dim r = dt.Rows(0)
            If Not comAno OrElse Db.Str(r, "ano") = "" Then Return Db.Str(r, "designacao").Trim()
            Return (Db.Str(r, "ano").Trim() & " " & Db.Str(r, "designacao").Trim()).Trim()
        End Function

        ''' <summary>The class as printed on documents: "5.º Ano - Turma A" (only "Turma A" without comAno).</summary>
        Public Function DaNomeTurmaParaImpressao(pkTurma As Integer, comAno As Boolean) As String
            Dim dt = Db.Q("SELECT t.designacao, coalesce(nullif(a.nomeextensoparaturma, ''), a.designacao, '') AS ano FROM turma t " &
                          "LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano WHERE t.pk_turma = @t", "t", pkTurma)
            If dt.Rows.Count = 0 Then Return ""
            Dim r = dt.Rows(0)
            Dim turma = "Turma " & Db.Str(r, "designacao").Trim()
            If Not comAno OrElse Db.Str(r, "ano") = "" Then Return turma
            Return Db.Str(r, "ano").Trim() & " - " & turma
        End Function

        ''' <summary>
        ''' The class as printed for one enrolment: the year is the student's year in the class
        ''' (matricula.fk_anonaturma) when set, for classes that mix years.
        ''' </summary>
        Public Function DaNomeTurmaParaImpressao(pkTurma As Integer, pkMatricula As Integer) As String
            Dim dt = Db.Q("SELECT t.designacao, coalesce(nullif(am.nomeextensoparaturma, ''), am.designacao, nullif(a.nomeextensoparaturma, ''), a.designacao, '') AS ano " &
                          "FROM turma t LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
                          "LEFT JOIN matricula m ON m.pk_matricula = @m AND m.fk_turma = t.pk_turma " &
                          "LEFT JOIN nomeanoescolar am ON am.pk_nomeanoescolar = m.fk_anonaturma WHERE t.pk_turma = @t", "t", pkTurma, "m", pkMatricula)
            If dt.Rows.Count = 0 Then Return ""
            Dim r = dt.Rows(0)
            Dim turma = "Turma " & Db.Str(r, "designacao").Trim()
            If Db.Str(r, "ano") = "" Then Return turma
            Return Db.Str(r, "ano").Trim() & " - " & turma
        End Function

        ''' <summary>The class director of a class, with the weekday and time when he receives the guardians.</summary>
        Public Function DaDadosDirectorTurma(pkTurma As Integer) As DTODirectorTurma
            Dim dto As New DTODirectorTurma
            Dim dt = Db.Q("SELECT p.pk_professor, coalesce(p.nome, '') AS nome, t.diaatendimento, coalesce(t.horaatendimento, '') AS horaatendimento " &
                          "FROM turma t LEFT JOIN professor p ON p.pk_professor = t.fk_professordirectorturma WHERE t.pk_turma = @t", "t", pkTurma)
            If dt.Rows.Count = 0 Then Return dto
            Dim r = dt.Rows(0)
            dto.PK_Professor = Db.I(r, "pk_professor")
            dto.Nome = Db.Str(r, "nome")
            dto.DiaAtendimento = Db.I(r, "diaatendimento")
            ' turma.diaatendimento counts 1 = Sunday, 2 = Monday ... 7 = Saturday
            dto.DiaAtendimentoTexto = If(dto.DiaAtendimento = 0, "", GLOBAL_.UtilService.DaDiaSemana((dto.DiaAtendimento + 5) Mod 7 + 1))
            dto.HoraAtendimento = Db.Str(r, "horaatendimento")
            Return dto
        End Function

        ''' <summary>
        ''' The subjects of a class graded on the four-level scale in a term: those of its offer
        ''' whose curricular matrix line is marked avaliacaoquartonivel and in which some student
        ''' of the class has a grade that term.
        ''' </summary>
        Public Function GetDisciplinasAlunos4NivelParaImpressao(pkTurma As Integer, periodo As Integer) As List(Of DTODisciplina)
            Return Db.Q(TurmaServiceNovoLayout.SelectDisciplinasTurma &
                        "AND mc.avaliacaoquartonivel AND EXISTS (SELECT 1 FROM avaliacaodisciplina av JOIN matricula m ON m.pk_matricula = av.fk_matricula " &
                        "WHERE m.fk_turma = oc.fk_turma AND av.fk_disciplina = d.pk_disciplina AND av.periodo = @p) " &
                        "ORDER BY mc.ordem, d.nomeextenso", "t", pkTurma, "p", periodo) _
                .Rows.Cast(Of DataRow)().Select(AddressOf TurmaServiceNovoLayout.ToDTODisciplina).ToList()
        End Function

    End Class

    Partial Public Class TurmaServiceNovoLayout

        Friend Const SelectAlunos As String =
            "SELECT m.pk_matricula, m.fk_aluno, m.fk_turma, coalesce(m.numeroordemturma, 0) AS numeroordemturma, coalesce(m.fk_situacaodamatricula, 0) AS fk_situacaodamatricula, " &
            "coalesce(a.nome, '') AS nome, coalesce(a.numeroprocesso, 0) AS numeroprocesso, coalesce(s.descricao, '') AS situacao " &
            "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno LEFT JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaodamatricula " &
            "WHERE m.fk_turma = @t "

        Friend Shared Function ToDTOAluno(r As DataRow) As DTOAlunoDaTurmaEDisciplina
            Return New DTOAlunoDaTurmaEDisciplina With {
                .PK_Aluno = Db.I(r, "fk_aluno"),
                .FK_Matricula = Db.I(r, "pk_matricula"),
                .FK_Turma = Db.I(r, "fk_turma"),
                .NomeAluno = Db.Str(r, "nome"),
                .NumeroAluno = Db.I(r, "numeroordemturma"),
                .NumeroProcesso = Db.I(r, "numeroprocesso"),
                .FK_SituacaoMatricula = Db.I(r, "fk_situacaodamatricula"),
                .SituacaoMatricula = Db.Str(r, "situacao")}
        End Function

        Friend Const SelectDisciplinasTurma As String =
            "SELECT d.pk_disciplina, oc.pk_ofertacurricular, coalesce(d.nomeextenso, '') AS nomeextenso, coalesce(d.nomereduzido, '') AS nomereduzido, " &
            "coalesce(mc.fk_grupoopcaodisciplinar, 0) AS fk_grupoopcaodisciplinar, coalesce(mc.ordem, 0) AS ordem, coalesce(mc.ensinoarticulado, false) AS ensinoarticulado " &
            "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
            "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE oc.fk_turma = @t "

        Friend Shared Function ToDTODisciplina(r As DataRow) As DTODisciplina
            Return New DTODisciplina With {
                .PK_Disciplina = Db.I(r, "pk_disciplina"),
                .FK_OfertaCurricular = Db.I(r, "pk_ofertacurricular"),
                .Nome = Db.Str(r, "nomeextenso"),
                .NomeReduzido = Db.Str(r, "nomereduzido"),
                .Abreviatura = If(Db.Str(r, "nomereduzido") <> "", Db.Str(r, "nomereduzido"), Db.Str(r, "nomeextenso")),
                .Fk_GrupoOpcaoDisciplinar = Db.I(r, "fk_grupoopcaodisciplinar"),
                .Ordem = Db.I(r, "ordem")}
        End Function

        ''' <summary>
        ''' The students enrolled in a class; with apenasActivos only the enrolments still active
        ''' (situations Ativo, Frequentado, AssistenciaFacultativa and Condicional).
        ''' </summary>
        Public Function DaListaAlunosTurma(pkTurma As Integer, apenasActivos As Boolean) As List(Of DTOAlunoDaTurmaEDisciplina)
            If apenasActivos Then Return DaListaAlunosTurma(pkTurma, 1, 4, 6, 8)
            Return Db.Q(SelectAlunos & "ORDER BY m.numeroordemturma, a.nome", "t", pkTurma).Rows.Cast(Of DataRow)().Select(AddressOf ToDTOAluno).ToList()
        End Function

        ''' <summary>The students of a class whose enrolment is in one of the situations given.</summary>
        Public Function DaListaAlunosTurma(pkTurma As Integer, ParamArray situacoes() As Integer) As List(Of DTOAlunoDaTurmaEDisciplina)
            Return Db.Q(SelectAlunos & "AND m.fk_situacaodamatricula = ANY(@s) ORDER BY m.numeroordemturma, a.nome", "t", pkTurma, "s", Db.Arr(situacoes)) _
                .Rows.Cast(Of DataRow)().Select(AddressOf ToDTOAluno).ToList()
        End Function

        ''' <summary>
        ''' The students of a class (one, when pkAluno is not 0), by student: the enrolment, the
        ''' name of the year and the class letter, in that order.
        ''' </summary>
        Public Function DaListaAlunosTurmaParaEB014(pkTurma As Integer, pkAluno As Integer) As Dictionary(Of Integer, List(Of String))
            Dim dc As New Dictionary(Of Integer, List(Of String))
            For Each r As DataRow In Db.Q("SELECT m.fk_aluno, m.pk_matricula, coalesce(a.designacao, '') AS ano, coalesce(t.designacao, '') AS turma " &
                                          "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) " &
                                          "JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t AND (@a = 0 OR m.fk_aluno = @a) " &
                                          "ORDER BY m.numeroordemturma, i.nome", "t", pkTurma, "a", pkAluno).Rows
                dc(Db.I(r, "fk_aluno")) = New List(Of String) From {Db.I(r, "pk_matricula").ToString(), Db.Str(r, "ano"), Db.Str(r, "turma")}
            Next
            Return dc
        End Function

        ''' <summary>
        ''' The students of a class enrolled at the date given (enrolled on or before it and not
        ''' left before it), with their guardian's name and e-mail.
        ''' </summary>
        Public Function DaListaAlunosTurmaParaEmail(pkTurma As Integer, data As Date) As List(Of DTOAlunoTurmaParaEmail)
            Return Db.Q("SELECT m.pk_matricula, m.fk_aluno, m.fk_turma, coalesce(m.numeroordemturma, 0) AS numero, coalesce(a.nome, '') AS nome, " &
                        "coalesce(e.nome, '') AS nomeee, coalesce(e.email, '') AS emailee FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                        "LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao " &
                        "WHERE m.fk_turma = @t AND (m.datamatricula IS NULL OR m.datamatricula <= @d) " &
                        "AND (m.fk_situacaodamatricula = ANY(@s) OR m.datasituacaodamatricula IS NULL OR m.datasituacaodamatricula >= @d) " &
                        "ORDER BY m.numeroordemturma, a.nome", "t", pkTurma, "d", data, "s", New Integer() {1, 4, 6, 8}) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunoTurmaParaEmail With {
                    .IDMatricula = Db.I(r, "pk_matricula"),
                    .FK_Aluno = Db.I(r, "fk_aluno"),
                    .PK_Turma = Db.I(r, "fk_turma"),
                    .Numero = Db.I(r, "numero"),
                    .NomeAluno = Db.Str(r, "nome"),
                    .NomeEncarregado = Db.Str(r, "nomeee"),
                    .EmailEncarregado = Db.Str(r, "emailee")}).ToList()
        End Function

        ''' <summary>The name of the level (cycle) of a class: its own level, else the level of its school year.</summary>
        Public Function DaNivelEnsinoTurma(pkTurma As Integer) As String
            Dim o = Db.S("SELECT n.designacao FROM turma t JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
                         "JOIN nivelensino n ON n.pk_nivelensino = coalesce(t.fk_nivelensino, a.fk_nivelensino) WHERE t.pk_turma = @t", "t", pkTurma)
            Return If(o Is Nothing, "", CStr(o))
        End Function

        ''' <summary>The name of the class director (or titular teacher) of a class.</summary>
        Public Function DaDirectorTurma(pkTurma As Integer) As String
            Dim o = Db.S("SELECT p.nome FROM turma t JOIN professor p ON p.pk_professor = t.fk_professordirectorturma WHERE t.pk_turma = @t", "t", pkTurma)
            Return If(o Is Nothing, "", CStr(o))
        End Function

        ''' <summary>
        ''' The subjects of a class in the order of its curricular matrix, followed (with
        ''' comEnsinoArticulado) by the subjects of articulated teaching its students attend.
        ''' </summary>
        Public Function DaListaDisciplinasTurmaEDeEnsinoArticulado(pkTurma As Integer, comEnsinoArticulado As Boolean) As List(Of DTODisciplinasTurma)
            Dim dt = Db.Q(SelectDisciplinasTurma & "AND (@ea OR NOT coalesce(mc.ensinoarticulado, false)) ORDER BY coalesce(mc.ensinoarticulado, false), mc.ordem, d.nomeextenso",
                          "t", pkTurma, "ea", comEnsinoArticulado)
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) New DTODisciplinasTurma With {
                .FK_Disciplina = Db.I(r, "pk_disciplina"),
                .PK_Disciplina = Db.I(r, "pk_disciplina"),
                .Disciplina = Db.Str(r, "nomeextenso"),
                .FK_OfertaCurricular = Db.I(r, "pk_ofertacurricular"),
                .Nome = Db.Str(r, "nomeextenso"),
                .Abreviatura = If(Db.Str(r, "nomereduzido") <> "", Db.Str(r, "nomereduzido"), Db.Str(r, "nomeextenso")),
                .Fk_GrupoOpcaoDisciplinar = Db.I(r, "fk_grupoopcaodisciplinar"),
                .EnsinoArticulado = Db.B(r, "ensinoarticulado"),
                .Ordem = Db.I(r, "ordem")}).ToList()
        End Function

        ''' <summary>
        ''' The subjects of a class. apenasComAvaliacao keeps those the curricular matrix marks as
        ''' graded; semOpcoes leaves out all but the first subject of each option group.
        ''' </summary>
        Public Function DaListaDeDisciplinasNaTurma(pkTurma As Integer, apenasComAvaliacao As Boolean, semOpcoes As Boolean) As List(Of DTODisciplina)
            Dim l = Db.Q(SelectDisciplinasTurma & "AND (NOT @av OR coalesce(mc.temavaliacao, true)) ORDER BY mc.ordem, d.nomeextenso", "t", pkTurma, "av", apenasComAvaliacao) _
                .Rows.Cast(Of DataRow)().Select(AddressOf ToDTODisciplina).ToList()
            If semOpcoes Then
                Dim vistos As New HashSet(Of Integer)
                l = l.Where(Function(d) d.Fk_GrupoOpcaoDisciplinar = 0 OrElse vistos.Add(d.Fk_GrupoOpcaoDisciplinar)).ToList()
            End If
            Return l
        End Function

        ''' <summary>The observations of a class for terms 1 to 3 (table observacaoturma), "" where there is none.</summary>
        Public Function DaListaObservacoesTurma(pkTurma As Integer) As List(Of String)
            Dim l As New List(Of String) From {"", "", ""}
            For Each r As DataRow In Db.Q("SELECT periodo, observacoes FROM observacaoturma WHERE fk_turma = @t AND coalesce(fk_momento, 0) = 0 AND periodo BETWEEN 1 AND 3", "t", pkTurma).Rows
                l(Db.I(r, "periodo") - 1) = Db.Str(r, "observacoes")
            Next
            Return l
        End Function

        ''' <summary>
        ''' The observations of a class for a term or, when momento (an evaluation moment of a
        ''' semester organisation, with its Id) is given, for that moment.
        ''' </summary>
        Public Shared Function GetObservacoesTurma(pkTurma As Integer, periodo As Integer, momento As Object) As String
            Dim idMomento As Integer = 0
            If momento IsNot Nothing Then idMomento = CInt(CallByName(momento, "Id", CallType.Get))
            Dim o = If(idMomento <> 0,
                       Db.S("SELECT observacoes FROM observacaoturma WHERE fk_turma = @t AND fk_momento = @m", "t", pkTurma, "m", idMomento),
                       Db.S("SELECT observacoes FROM observacaoturma WHERE fk_turma = @t AND coalesce(fk_momento, 0) = 0 AND periodo = @p", "t", pkTurma, "p", periodo))
            Return If(o Is Nothing, "", CStr(o))
        End Function

        ''' <summary>The levels flagged for one level key.</summary>
        Public Function VerificaNivel(fkNivelEnsino As Integer) As Dictionary(Of NivelEnsino, Boolean)
            Return MapaNiveis({fkNivelEnsino})
        End Function

        ''' <summary>True when the school year of the class is the last year of its level.</summary>
        Public Function VerificaTurmaUltimoAnoNoNivelEnsino(pkTurma As Integer) As Boolean
            Return Db.Int("SELECT count(*) FROM turma t JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
                          "WHERE t.pk_turma = @t AND t.fk_ano = (SELECT max(a2.pk_nomeanoescolar) FROM nomeanoescolar a2 WHERE a2.fk_nivelensino = a.fk_nivelensino)", "t", pkTurma) > 0
        End Function

        ''' <summary>
        ''' The student's number in a class: the order number of his enrolment in that class (the
        ''' student being the one of pkMatricula, which may be an enrolment in another class).
        ''' </summary>
        Public Shared Function DataOrdemMatriculaTurma(pkTurma As Integer, pkMatricula As Integer) As Integer
            Return Db.Int("SELECT coalesce(m.numeroordemturma, 0) FROM matricula m JOIN matricula x ON x.fk_aluno = m.fk_aluno " &
                          "WHERE x.pk_matricula = @m AND m.fk_turma = @t ORDER BY m.pk_matricula DESC LIMIT 1", "t", pkTurma, "m", pkMatricula)
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    ''' <summary>The class director of a class and when he receives the guardians.</summary>
    Partial Public Class DTODirectorTurma
        Public Property PK_Professor As Integer
        Public Property Nome As String = ""
        Public Property DiaAtendimento As Integer
        Public Property DiaAtendimentoTexto As String = ""
        Public Property HoraAtendimento As String = ""
    End Class

End Namespace
