Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    Partial Public Class MatriculaService

        ''' <summary>The guardian of key pkEncarregado (table encarregadoeducacao) with his postal code; an empty one when not found.</summary>
        Public Function DaDadosEncarregadoEducacao(pkEncarregado As Integer) As DTOEncEducacao
            Dim dto As New DTOEncEducacao
            Dim dt = Db.Q("SELECT e.*, coalesce(cp.cp4, '') AS cp_cp4, coalesce(cp.cp3, '') AS cp_cp3, coalesce(cp.localidade, '') AS cp_localidade " &
                          "FROM encarregadoeducacao e LEFT JOIN codigopostal cp ON cp.pk_codigopostal = e.fk_codigopostal WHERE e.pk_encarregadoeducacao = @e", "e", pkEncarregado)
            If dt.Rows.Count = 0 Then Return dto
            Dim r = dt.Rows(0)
            dto.Pk_EncarregadoEducacao = Db.I(r, "pk_encarregadoeducacao")
            dto.Nome = Db.Str(r, "nome")
            dto.NIF = Db.I(r, "nif")
            dto.Tipo = Db.I(r, "tipo")
            dto.Email = Db.Str(r, "email")
            dto.Telefone = Db.Str(r, "telefone")
            dto.Telemovel = Db.Str(r, "telemovel")
            dto.Residencia = Db.Str(r, "residencia")
            dto.Fk_CodigoPostal = Db.I(r, "fk_codigopostal")
            dto.Fk_FormacaoProfissional = Db.I(r, "fk_formacaoprofissional")
            dto.Fk_Nacionalidade = Db.I(r, "fk_nacionalidade")
            dto.Fk_Naturalidade = Db.I(r, "fk_naturalidade")
            dto.Fk_Profissao = Db.I(r, "fk_profissao")
            dto.Fk_Provincia = Db.I(r, "fk_provincia")
            dto.Fk_SituacaoEmprego = Db.I(r, "fk_situacaoemprego")
            dto.CP4 = Db.Str(r, "cp_cp4")
            dto.CP3 = Db.Str(r, "cp_cp3")
            dto.Localidade = Db.Str(r, "cp_localidade")
            Return dto
        End Function

        ''' <summary>
        ''' The student's enrolment in a class or, failing that, in a school year (turmaOuAno is a
        ''' class key or a calendar year); the latest one; 0 when none.
        ''' </summary>
        Public Function DaIDMatriculaAluno(pkAluno As Integer, turmaOuAno As Integer) As Integer
            Return Db.Int("SELECT m.pk_matricula FROM matricula m LEFT JOIN turma t ON t.pk_turma = m.fk_turma " &
                          "WHERE m.fk_aluno = @a AND (m.fk_turma = @x OR t.anolectivo = @x) ORDER BY (m.fk_turma = @x) DESC, m.pk_matricula DESC LIMIT 1",
                          "a", pkAluno, "x", turmaOuAno)
        End Function

        ''' <summary>The foreign languages of an enrolment, first language first (table linguaestrangeiramatricula).</summary>
        Public Function DaLinguasEstrangeirasAluno(pkMatricula As Integer) As List(Of String)
            Return Db.Q("SELECT coalesce(d.nomeextenso, '') AS nome FROM linguaestrangeiramatricula l JOIN disciplina d ON d.pk_disciplina = l.fk_disciplina " &
                        "WHERE l.fk_matricula = @m ORDER BY l.ordem", "m", pkMatricula).Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "nome")).ToList()
        End Function

        ''' <summary>
        ''' The CEF courses (level 7) of the enrolments given, as a sentence for the observations:
        ''' " Curso de Educação e Formação: X; Y."; "" when none.
        ''' </summary>
        Public Function Get_CursosCEFAluno(pksMatricula As List(Of Integer)) As String
            Dim nomes = Db.Q("SELECT DISTINCT c.nome FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma JOIN curso c ON c.pk_curso = t.fk_curso " &
                             "LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
                             "WHERE m.pk_matricula = ANY(@m) AND coalesce(t.fk_nivelensino, a.fk_nivelensino) = @n ORDER BY c.nome",
                             "m", Db.Arr(pksMatricula), "n", CInt(NivelEnsino.CEF)).Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "nome")).Where(Function(n) n <> "").ToList()
            If nomes.Count = 0 Then Return ""
            Return " Curso de Educação e Formação: " & String.Join("; ", nomes) & "."
        End Function

        ''' <summary>The school year (grade) of an enrolment: the student's year in the class, else the class's year.</summary>
        Public Function Get_FKAno(pkMatricula As Integer) As Integer
            Return Db.Int("SELECT coalesce(m.fk_anonaturma, t.fk_ano) FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.pk_matricula = @m", "m", pkMatricula)
        End Function

        ''' <summary>The student's enrolments in a school year (by calendar year), each with its class, in enrolment order.</summary>
        Public Function Get_MatriculaETurma(pkAluno As Integer, anoLectivo As Integer) As Dictionary(Of Integer, Integer)
            Dim dc As New Dictionary(Of Integer, Integer)
            For Each r As DataRow In Db.Q("SELECT m.pk_matricula, m.fk_turma FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                                          "WHERE m.fk_aluno = @a AND t.anolectivo = @y ORDER BY m.datamatricula, m.pk_matricula", "a", pkAluno, "y", anoLectivo).Rows
                dc(Db.I(r, "pk_matricula")) = Db.I(r, "fk_turma")
            Next
            Return dc
        End Function

        ''' <summary>
        ''' The annotation (averbamento) of an enrolment for a term (table averbamento): its type,
        ''' its text ("Transitou", ...) and its date; empty texts and no date when there is none.
        ''' </summary>
        Public Function ListarAverbamentoDoAluno(pkMatricula As Integer, periodo As Integer) As Tuple(Of String, String, Date?)
            Dim dt = Db.Q("SELECT coalesce(tipo, '') AS tipo, coalesce(descricao, '') AS descricao, data FROM averbamento " &
                          "WHERE fk_matricula = @m AND periodo <= @p ORDER BY periodo DESC, data DESC NULLS LAST LIMIT 1", "m", pkMatricula, "p", periodo)
            If dt.Rows.Count = 0 Then Return Tuple.Create(Of String, String, Date?)("", "", Nothing)
            Dim r = dt.Rows(0)
            Return Tuple.Create(Of String, String, Date?)(Db.Str(r, "tipo"), Db.Str(r, "descricao"), Db.DN(r, "data"))
        End Function

    End Class

    ''' <summary>An enrolment with its class, as DaMatriculaETurma returns it.</summary>
    Partial Public Class DTOMatriculaETurma
        Public Property Pk_Matricula As Integer
        Public Property Pk_Turma As Integer
        Public Property TurmaDesignacao As String = ""
        Public Property AnoNomeExtensoTurma As String = ""
        Public Property Fk_Nivel As Integer
        Public Property Fk_SituacaoDaMatricula As Integer
    End Class

    Partial Public Class MatriculasNovoLayoutService

        ''' <summary>The transit mention of an enrolment in a class (matricula.transitaextenso), "" when none.</summary>
        Public Function ListarMencaoByIdMatricula(pkMatricula As Integer, pkTurma As Integer) As String
            Dim o = Db.S("SELECT transitaextenso FROM matricula WHERE pk_matricula = @m AND (@t = 0 OR fk_turma = @t)", "m", pkMatricula, "t", pkTurma)
            Return If(o Is Nothing, "", CStr(o).Trim())
        End Function

        ''' <summary>
        ''' The name of the level of the student's latest enrolment (up to the school year given,
        ''' when not 0), in capitals when emMaiusculas.
        ''' </summary>
        Public Function DaUltimoNomeNivelEnsinoDoAluno(pkAluno As Integer, emMaiusculas As Boolean, Optional anoLectivo As Integer = 0) As String
            Dim o = Db.S("SELECT n.designacao FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) " &
                         "JOIN nivelensino n ON n.pk_nivelensino = coalesce(m.fk_nivel, t.fk_nivelensino, a.fk_nivelensino) " &
                         "WHERE m.fk_aluno = @a AND (@y = 0 OR t.anolectivo <= @y) ORDER BY t.anolectivo DESC, m.pk_matricula DESC LIMIT 1", "a", pkAluno, "y", anoLectivo)
            Dim nome = If(o Is Nothing, "", CStr(o))
            Return If(emMaiusculas, nome.ToUpper(), nome)
        End Function

        ''' <summary>
        ''' The student's enrolment in a school year with its class (the latest; only one in an
        ''' active situation when apenasActiva); Nothing when he has none.
        ''' </summary>
        Public Function DaMatriculaETurma(pkAluno As Integer, anoLectivo As Integer, apenasActiva As Boolean) As DTOMatriculaETurma
            Dim dt = Db.Q("SELECT m.pk_matricula, t.pk_turma, coalesce(t.designacao, '') AS designacao, coalesce(nullif(a.nomeextensoparaturma, ''), a.designacao, '') AS ano, " &
                          "coalesce(m.fk_nivel, a.pk_nomeanoescolar, 0) AS nivel, coalesce(m.fk_situacaodamatricula, 0) AS situacao " &
                          "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) " &
                          "WHERE m.fk_aluno = @a AND t.anolectivo = @y AND (NOT @s OR m.fk_situacaodamatricula = ANY(@act)) ORDER BY m.pk_matricula DESC LIMIT 1",
                          "a", pkAluno, "y", anoLectivo, "s", apenasActiva, "act", New Integer() {1, 4, 6, 8})
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            Return New DTOMatriculaETurma With {
                .Pk_Matricula = Db.I(r, "pk_matricula"),
                .Pk_Turma = Db.I(r, "pk_turma"),
                .TurmaDesignacao = Db.Str(r, "designacao"),
                .AnoNomeExtensoTurma = Db.Str(r, "ano"),
                .Fk_Nivel = Db.I(r, "nivel"),
                .Fk_SituacaoDaMatricula = Db.I(r, "situacao")}
        End Function

        ''' <summary>Every enrolment of a class (key) with its student (value), by number in class.</summary>
        Public Function Get_PKsMatriculaEAlunoDaTurma(pkTurma As Integer) As Dictionary(Of Integer, Integer)
            Dim dc As New Dictionary(Of Integer, Integer)
            For Each r As DataRow In Db.Q("SELECT pk_matricula, fk_aluno FROM matricula WHERE fk_turma = @t ORDER BY numeroordemturma, pk_matricula", "t", pkTurma).Rows
                dc(Db.I(r, "pk_matricula")) = Db.I(r, "fk_aluno")
            Next
            Return dc
        End Function

        ''' <summary>As Get_PKsMatriculaEAlunoDaTurma, only the enrolments in an active situation.</summary>
        Public Function Get_PKsMatriculaEAlunoDaTurma_Matriculados(pkTurma As Integer) As Dictionary(Of Integer, Integer)
            Dim dc As New Dictionary(Of Integer, Integer)
            For Each r As DataRow In Db.Q("SELECT pk_matricula, fk_aluno FROM matricula WHERE fk_turma = @t AND fk_situacaodamatricula = ANY(@s) ORDER BY numeroordemturma, pk_matricula",
                                          "t", pkTurma, "s", New Integer() {1, 4, 6, 8}).Rows
                dc(Db.I(r, "pk_matricula")) = Db.I(r, "fk_aluno")
            Next
            Return dc
        End Function

        ''' <summary>
        ''' The students of a class as a table (columns Pk_Matricula, Fk_Aluno, Nome,
        ''' NumeroOrdemTurma, NumeroProcesso, Fk_SituacaoDaMatricula); only active enrolments when apenasActivos.
        ''' </summary>
        Public Function DaListaAlunosTurma(pkTurma As Integer, apenasActivos As Boolean) As DataTable
            Return Db.Q("SELECT m.pk_matricula AS ""Pk_Matricula"", m.fk_aluno AS ""Fk_Aluno"", coalesce(a.nome, '') AS ""Nome"", m.numeroordemturma AS ""NumeroOrdemTurma"", " &
                        "a.numeroprocesso AS ""NumeroProcesso"", m.fk_situacaodamatricula AS ""Fk_SituacaoDaMatricula"" " &
                        "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t AND (NOT @s OR m.fk_situacaodamatricula = ANY(@act)) " &
                        "ORDER BY m.numeroordemturma, a.nome", "t", pkTurma, "s", apenasActivos, "act", New Integer() {1, 4, 6, 8})
        End Function

        ''' <summary>
        ''' The schools a student was transferred from and to, for an enrolment (matricula
        ''' escolaanterior / escoladestino): two entries, both "" when there was no transfer.
        ''' </summary>
        Public Function DaEscolaAntesEDepoisDaTransferencia(pkMatricula As Integer) As List(Of String)
            Dim dt = Db.Q("SELECT coalesce(m.escolaanterior, '') AS antes, coalesce(m.escoladestino, '') AS depois FROM matricula m " &
                          "WHERE m.pk_matricula = @m AND m.fk_situacaodamatricula = @tr", "m", pkMatricula, "tr", CInt(SituacaoMatricula.Transferido))
            If dt.Rows.Count = 0 OrElse (Db.Str(dt.Rows(0), "antes") = "" AndAlso Db.Str(dt.Rows(0), "depois") = "") Then Return New List(Of String) From {"", ""}
            Return New List(Of String) From {Db.Str(dt.Rows(0), "antes"), Db.Str(dt.Rows(0), "depois")}
        End Function

        ''' <summary>
        ''' When the student finished the 3rd cycle or a CEF course: Key is the calendar year of
        ''' the school year in which his last enrolment at that level, in the last year of the
        ''' level, was concluded (0 when he has not finished); Value is True when that level is CEF.
        ''' </summary>
        Public Function VerificaQuandoAlunoTerminou3CicloOuCEF(pkAluno As Integer) As KeyValuePair(Of Integer, Boolean)
            Dim dt = Db.Q("SELECT t.anolectivo, coalesce(t.fk_nivelensino, a.fk_nivelensino) AS nivel, m.fk_situacaodamatricula, " &
                          "(t.fk_ano = (SELECT max(a2.pk_nomeanoescolar) FROM nomeanoescolar a2 WHERE a2.fk_nivelensino = a.fk_nivelensino)) AS ultimoano " &
                          "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
                          "WHERE m.fk_aluno = @a AND coalesce(t.fk_nivelensino, a.fk_nivelensino) IN (@c3, @cef) ORDER BY t.anolectivo DESC, m.pk_matricula DESC LIMIT 1",
                          "a", pkAluno, "c3", CInt(NivelEnsino.TerceiroCiclo), "cef", CInt(NivelEnsino.CEF))
            If dt.Rows.Count = 0 Then Return New KeyValuePair(Of Integer, Boolean)(0, False)
            Dim r = dt.Rows(0)
            Dim cef = Db.I(r, "nivel") = CInt(NivelEnsino.CEF)
            Dim concluiu = Db.I(r, "fk_situacaodamatricula") = CInt(SituacaoMatricula.Concluido) AndAlso Db.B(r, "ultimoano")
            Return New KeyValuePair(Of Integer, Boolean)(If(concluiu, Db.I(r, "anolectivo"), 0), cef)
        End Function

    End Class

    Partial Public Class ProfessorService

        ''' <summary>The summary of the pedagogical team for a student in a term (table equipapedagogicasintese); a new, empty record when none.</summary>
        Public Function DaEquipaPedagogicaSinteses(pkMatricula As Integer, periodo As Integer) As InovarDal.DALENSINOBASICO.EquipaPedagogicaSintese
            Dim pk = Db.Int("SELECT pk_equipapedagogicasintese FROM equipapedagogicasintese WHERE fk_matricula = @m AND periodo = @p ORDER BY pk_equipapedagogicasintese DESC LIMIT 1",
                            "m", pkMatricula, "p", periodo)
            Return If(pk = 0, New InovarDal.DALENSINOBASICO.EquipaPedagogicaSintese(), New InovarDal.DALENSINOBASICO.EquipaPedagogicaSintese(pk))
        End Function

        ''' <summary>The intermediate (mid-term) summary of the pedagogical team for a student; a new, empty record when none.</summary>
        Public Function DaEquipaPedagogicaSintesesIntercalar(pkMatricula As Integer, periodo As Integer) As InovarDal.DALENSINOBASICO.EquipaPedagogicaSintesesIntercalare
            Dim pk = Db.Int("SELECT pk_equipapedagogicasintesesintercalares FROM equipapedagogicasintesesintercalares WHERE fk_matricula = @m AND periodo = @p " &
                            "ORDER BY pk_equipapedagogicasintesesintercalares DESC LIMIT 1", "m", pkMatricula, "p", periodo)
            Return If(pk = 0, New InovarDal.DALENSINOBASICO.EquipaPedagogicaSintesesIntercalare(), New InovarDal.DALENSINOBASICO.EquipaPedagogicaSintesesIntercalare(pk))
        End Function

        Private Shared Function ToDTOProfessor(r As DataRow) As DTOProfessores
            Return New DTOProfessores With {.PK_Professor = Db.I(r, "pk_professor"), .Nome = Db.Str(r, "nome"), .NomeReduzido = Db.Str(r, "nomereduzido")}
        End Function

        ''' <summary>The teachers of a school (only the active ones when apenasActivos), by name.</summary>
        Public Function DaListaProfessores(idEscola As Integer, Optional apenasActivos As Boolean = False) As List(Of DTOProfessores)
            Return Db.Q("SELECT pk_professor, coalesce(nome, '') AS nome, coalesce(nomereduzido, '') AS nomereduzido FROM professor " &
                        "WHERE (fk_escola = @e OR fk_escola IS NULL) AND (NOT @a OR coalesce(activo, true)) ORDER BY nome", "e", idEscola, "a", apenasActivos) _
                .Rows.Cast(Of DataRow)().Select(AddressOf ToDTOProfessor).ToList()
        End Function

        ''' <summary>The teachers who teach in a class (table ligacaoprofessorturma), by name.</summary>
        Public Function DaListaProfessoresTurma(pkTurma As Integer) As List(Of DTOProfessores)
            Return Db.Q("SELECT DISTINCT p.pk_professor, coalesce(p.nome, '') AS nome, coalesce(p.nomereduzido, '') AS nomereduzido FROM ligacaoprofessorturma l " &
                        "JOIN professor p ON p.pk_professor = l.fk_professor WHERE l.fk_turma = @t ORDER BY 2", "t", pkTurma) _
                .Rows.Cast(Of DataRow)().Select(AddressOf ToDTOProfessor).ToList()
        End Function

        ''' <summary>The classes of a school year in which a teacher teaches or that he directs.</summary>
        Public Function DaListaTurmasProfessorActivo(pkProfessor As Integer, anoLectivo As Integer) As List(Of DTOTurmas)
            Return Db.Q(TurmaService.SelectTurmas & "WHERE t.anolectivo = @a AND (t.fk_professordirectorturma = @p OR EXISTS " &
                        "(SELECT 1 FROM ligacaoprofessorturma l WHERE l.fk_turma = t.pk_turma AND l.fk_professor = @p)) ORDER BY t.fk_ano, t.designacao",
                        "a", anoLectivo, "p", pkProfessor).Rows.Cast(Of DataRow)().Select(AddressOf TurmaService.ToDTO).ToList()
        End Function

    End Class

    Partial Public Class ProfessorServiceNovoLayout

        ''' <summary>
        ''' The subjects in which a teacher gives individual support lessons in a school year (table
        ''' apoioindividual), each with the group (class or year) of the students supported.
        ''' </summary>
        Public Function DaListaDisciplinasAulasApoioIndividuaisProfessor(pkProfessor As Integer, anoLectivo As Integer) As List(Of DTODisciplinaAnoApoioIndividual)
            Return Db.Q("SELECT DISTINCT ai.fk_disciplina, coalesce(d.nomeextenso, '') AS disciplina, coalesce(ai.grupo, '') AS grupo, coalesce(ai.fk_curso, 0) AS fk_curso " &
                        "FROM apoioindividual ai JOIN disciplina d ON d.pk_disciplina = ai.fk_disciplina " &
                        "WHERE ai.fk_professor = @p AND ai.anolectivo = @a ORDER BY 2, 3", "p", pkProfessor, "a", anoLectivo) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTODisciplinaAnoApoioIndividual(Db.I(r, "fk_disciplina"), Db.Str(r, "disciplina"), Db.Str(r, "grupo"), Db.I(r, "fk_curso"))).ToList()
        End Function

    End Class

    ''' <summary>A course (table curso).</summary>
    Partial Public Class DTOCurso
        Public Property PK_Curso As Integer
        Public Property Nome As String = ""
        Public Property CodigoInterno As Integer
        Public Property DecretoLei As String = ""
    End Class

    Partial Public Class CurriculosService

        Private Shared Function CursoDe(dt As DataTable) As DTOCurso
            Dim c As New DTOCurso
            If dt.Rows.Count = 0 Then Return c
            Dim r = dt.Rows(0)
            c.PK_Curso = Db.I(r, "pk_curso")
            c.Nome = Db.Str(r, "nome")
            c.CodigoInterno = Db.I(r, "codigo_interno")
            c.DecretoLei = Db.Str(r, "decretolei")
            Return c
        End Function

        ''' <summary>A course; an empty one when it does not exist.</summary>
        Public Function DaCurso(pkCurso As Integer) As DTOCurso
            Return CursoDe(Db.Q("SELECT pk_curso, nome, codigo_interno, decretolei FROM curso WHERE pk_curso = @c", "c", pkCurso))
        End Function

        ''' <summary>The course of a class, with the school years it spans for the class; an empty one when it has none.</summary>
        Public Function DaCursoDaTurma(pkTurma As Integer) As DALDTOs.DTOCursoTurma
            Return DALDTOs.DTOCursoTurma.DaCursoDaTurma(pkTurma)
        End Function

        Public Function DaNomeCursoDaTurma(pkTurma As Integer) As String
            Return DaCursoDaTurma(pkTurma).Nome
        End Function

        ''' <summary>The level of a class: its own, else that of its school year; 0 when unknown.</summary>
        Public Function DaIDNivelEnsinoPelaTurma(pkTurma As Integer) As Integer
            Return Db.Int("SELECT coalesce(t.fk_nivelensino, a.fk_nivelensino, 0) FROM turma t LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano WHERE t.pk_turma = @t", "t", pkTurma)
        End Function

        ''' <summary>The course of each class given: {key of the course, name of the course}; classes without a course are left out.</summary>
        Public Function DaIDNomeCursoPelasTurmas(pksTurma As List(Of Integer)) As Dictionary(Of Integer, String())
            Dim dc As New Dictionary(Of Integer, String())
            For Each r As DataRow In Db.Q("SELECT t.pk_turma, c.pk_curso, coalesce(c.nome, '') AS nome FROM turma t JOIN curso c ON c.pk_curso = t.fk_curso WHERE t.pk_turma = ANY(@t)",
                                          "t", Db.Arr(pksTurma)).Rows
                dc(Db.I(r, "pk_turma")) = New String() {CStr(Db.I(r, "pk_curso")), Db.Str(r, "nome")}
            Next
            Return dc
        End Function

        ''' <summary>
        ''' The qualitative grades (table tipoavaliacao) a school uses at a level (level 0: every
        ''' level); only the active ones when apenasActivas; with incluiVazia a first blank grade.
        ''' </summary>
        Public Function DaListaNotasAvaliacaoQualitativa(idEscola As Integer, idNivelEnsino As Integer, apenasActivas As Boolean, incluiVazia As Boolean) As List(Of DTOTipoAvaliacao)
            Dim l As New List(Of DTOTipoAvaliacao)
            If incluiVazia Then l.Add(New DTOTipoAvaliacao With {.Valor = "", .Descricao = "", .Activo = True})
            l.AddRange(Db.Q("SELECT pk_tipoavaliacao, coalesce(valor, '') AS valor, coalesce(descricao, '') AS descricao, coalesce(activo, true) AS activo, coalesce(ordem, 0) AS ordem " &
                            "FROM tipoavaliacao WHERE (fk_escola = @e OR fk_escola IS NULL) AND (@n = 0 OR fk_nivelensino = @n OR fk_nivelensino IS NULL) AND (NOT @a OR coalesce(activo, true)) " &
                            "ORDER BY ordem, valor", "e", idEscola, "n", idNivelEnsino, "a", apenasActivas) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOTipoAvaliacao With {
                    .PK_TipoAvaliacao = Db.I(r, "pk_tipoavaliacao"), .Valor = Db.Str(r, "valor"), .Descricao = Db.Str(r, "descricao"),
                    .Activo = Db.B(r, "activo"), .Ordem = Db.I(r, "ordem")}))
            Return l
        End Function

    End Class

    Partial Public Class AnoLectivoService

        ''' <summary>
        ''' True when the school year of the class has an intermediate (mid-term) end date set for
        ''' the term (anolectivo p1/p2/p3datafimintercalar).
        ''' </summary>
        Public Shared Function HasDataIntercalar(periodo As Integer, pkTurma As Integer) As Boolean
            If periodo < 1 OrElse periodo > 3 Then Return False
            Return Db.Int("SELECT count(*) FROM turma t JOIN anolectivo a ON a.ano = t.anolectivo AND (a.fk_escola IS NULL OR a.fk_escola = t.fk_escola) " &
                          "WHERE t.pk_turma = @t AND (CASE @p WHEN 1 THEN a.p1datafimintercalar WHEN 2 THEN a.p2datafimintercalar ELSE a.p3datafimintercalar END) IS NOT NULL",
                          "t", pkTurma, "p", periodo) > 0
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    ''' <summary>A grade of the qualitative scale (table tipoavaliacao).</summary>
    Partial Public Class DTOTipoAvaliacao
        Public Property PK_TipoAvaliacao As Integer
        Public Property Valor As String = ""
        Public Property Descricao As String = ""
        Public Property Activo As Boolean
        Public Property Ordem As Integer
    End Class

End Namespace
