Imports DW
Imports DW.Entities
Imports InovarMais.Core.Shared

Namespace InovarServices

    ''' <summary>
    ''' Reads one school year of the data warehouse (tables dw_*) into a WareHouse: the classes of
    ''' the chosen school years and kinds of teaching, their enrolments with grades and absences,
    ''' the period dates, the lessons and the absence limits.
    ''' </summary>
    Public Class DataWareHouseLoader

        ''' <summary>
        ''' The school year that filters the period and class queries and that is stamped on each
        ''' absence read.
        ''' </summary>
        Private ReadOnly _anoLetivo As Integer
        ''' <summary>
        ''' Acores and the tax number are only copied onto the returned WareHouse; no query here
        ''' filters by them.
        ''' </summary>
        Private ReadOnly _acores As Boolean
        Private ReadOnly _nif As String
        ''' <summary>
        ''' An empty array means no filter by school year, so every class that passes the teaching
        ''' flags is kept.
        ''' </summary>
        Private ReadOnly _levels As LevelEnum()

        ''' <summary>The loader of a school year; with no years given, every year is read.</summary>
        Public Sub New(anoLetivo As Integer, acores As Boolean, nif As String, ParamArray levels As LevelEnum())
            _anoLetivo = anoLetivo
            _acores = acores
            _nif = nif
            ' A Nothing array becomes empty and Nothing entries are dropped, so a call with no
            ' years, or with only Nothing years, reads every year.
            _levels = If(levels, New LevelEnum() {}).Where(Function(x) x IsNot Nothing).ToArray()
        End Sub

        ''' <summary>
        ''' Reads the warehouse. The first six flags choose the classes by teaching: professional,
        ''' CEF, vocational, pre-school, secondary and basic; the others choose what is read for each
        ''' enrolment: grades, absences (with behaviour records) and module grades.
        ''' </summary>
        Public Function GetWareHouse(profissional As Boolean, cef As Boolean, vocacional As Boolean, preEscolar As Boolean, secundario As Boolean, basico As Boolean,
                                     notas As Boolean, faltas As Boolean, modulos As Boolean) As WareHouse
            ' The WareHouse is filled step by step below, and each later query hangs its rows on
            ' objects created earlier.
            Dim wh As New WareHouse With {.Year = _anoLetivo, .Acores = _acores, .Nif = _nif}

            ' Periods are read for the whole school year in start-date order; the teaching flags
            ' do not filter them.
            For Each r As DataRow In DwSql.Q("SELECT tipo_organizacao, periodo, data_inicio, data_fim FROM dw_periodo WHERE ano_letivo = @ano ORDER BY data_inicio", "ano", _anoLetivo).Rows
                wh.Periodos.Add(New PeriodoDatas With {.TipoOrganizacao = CType(DwSql.Int(r, "tipo_organizacao"), TipoOrganizacao), .Periodo = CType(DwSql.Int(r, "periodo"), PeriodsEnum),
                                .Inicio = DwSql.Dat(r, "data_inicio"), .Fim = DwSql.Dat(r, "data_fim")})
            Next

            ' The classes of the chosen years and teachings
            For Each r As DataRow In DwSql.Q("SELECT id, nome, id_ano, tipo_ensino FROM dw_turma WHERE ano_letivo = @ano ORDER BY nome", "ano", _anoLetivo).Rows
                ' GetLevelByID gives Nothing for a year key it does not know, and such a class is
                ' skipped below with everything that hangs on it.
                Dim lvl = LevelEnum.GetLevelByID(DwSql.Int(r, "id_ano"))
                Dim tipo = CType(DwSql.Int(r, "tipo_ensino"), TipoEnsino)
                If lvl Is Nothing OrElse (_levels.Length > 0 AndAlso Not _levels.Contains(lvl)) Then Continue For
                ' Escolhida turns the class's year and kind of teaching into one of the six
                ' teaching flags.
                If Not Escolhida(lvl, tipo, profissional, cef, vocacional, preEscolar, secundario, basico) Then Continue For
                wh.Turmas.Add(New Classe With {.ID = DwSql.Str(r, "id"), .Nome = DwSql.Str(r, "nome"), .Level = lvl, .TipoEnsino = tipo})
            Next
            ' The classes are keyed by ID; a repeated ID in dw_turma would make ToDictionary
            ' throw.
            Dim turmas = wh.Turmas.ToDictionary(Function(x) x.ID)
            ' Only the kept classes' IDs are sent as one array to ANY(@ids), so every id_turma
            ' read back is a key of turmas and the lookups below always find it.
            Dim ids = turmas.Keys.ToArray()

            ' The ORDER BY keeps each class's subject list sorted by ordem, then by name, as rows
            ' are appended.
            For Each r As DataRow In DwSql.Q("SELECT id_turma, nome, sigla, ordem FROM dw_turma_disciplina WHERE id_turma = ANY(@ids) ORDER BY ordem, nome", "ids", ids).Rows
                turmas(DwSql.Str(r, "id_turma")).Disciplinas.Add(New DisciplinaTurma With {.Nome = DwSql.Str(r, "nome"), .Sigla = DwSql.Str(r, "sigla"), .Ordem = DwSql.Int(r, "ordem")})
            Next

            ' One student per enrolment
            Dim porMatricula As New Dictionary(Of Integer, Student)
            ' There is one Student object per enrolment row, not per pupil: a pupil with two
            ' enrolments in kept classes appears twice with the same Id.
            For Each r As DataRow In DwSql.Q("SELECT m.id, m.id_aluno, m.id_turma, m.id_ano, m.tipo_ensino, m.situacao, m.data_situacao, m.data_inicio, m.ordem, m.cei, m.escalao_ase, " &
                                          "a.numero, a.nome, a.sexo FROM dw_matricula m JOIN dw_aluno a ON a.id = m.id_aluno WHERE m.id_turma = ANY(@ids) ORDER BY a.nome", "ids", ids).Rows
                Dim s As New Student With {.Id = DwSql.Int(r, "id_aluno"), .Number = DwSql.Str(r, "numero"), .Nome = DwSql.Str(r, "nome"),
                    .Sexo = If(DwSql.Str(r, "sexo") = "M", GenderEnum.Masculino, If(DwSql.Str(r, "sexo") = "F", GenderEnum.Feminino, GenderEnum.Todos)),
                    .Matricula = New Registration With {.Id = DwSql.Int(r, "id"), .IDClasse = DwSql.Str(r, "id_turma"), .LevelID = DwSql.Int(r, "id_ano"),
                        .Tipo = CType(DwSql.Int(r, "tipo_ensino"), TipoEnsino), .Situation = CType(DwSql.Int(r, "situacao"), RegistrationSituationEnum),
                        .SituationDate = DwSql.Dat(r, "data_situacao"), .DataInicio = DwSql.Dat(r, "data_inicio"), .Ordem = DwSql.Int(r, "ordem"),
                        .CEI = DwSql.Bool(r, "cei"), .EscalaoASE = DwSql.Str(r, "escalao_ase")}}
                ' Enrolments are keyed by their own id for the lookups below; a repeated id keeps
                ' the later Student in the map, while both stay in Students.
                porMatricula(s.Matricula.Id) = s
                wh.Students.Add(s)
            Next
            ' These enrolment keys limit every per-student query below to the students just
            ' loaded.
            Dim mats = porMatricula.Keys.ToArray()

            For Each r As DataRow In DwSql.Q("SELECT id_matricula, nome, sigla, situacao, data_situacao FROM dw_matricula_disciplina WHERE id_matricula = ANY(@m)", "m", mats).Rows
                porMatricula(DwSql.Int(r, "id_matricula")).Disciplinas.Add(New MatriculaDisciplina With {.Nome = DwSql.Str(r, "nome"), .Sigla = DwSql.Str(r, "sigla"),
                    .Situation = CType(DwSql.Int(r, "situacao"), RegistrationSituationEnum), .DataSituacao = DwSql.Dat(r, "data_situacao")})
            Next

            ' Two boolean parameters pick the rows. With notas only, @comModulos is false, so only
            ' rows with a null or empty module pass. With modulos only, only rows with a module
            ' pass. With both, every row passes. With neither, the block is skipped.
            If notas OrElse modulos Then
                For Each r As DataRow In DwSql.Q("SELECT id_matricula, disciplina, sigla, modulo, modulo_nome, periodo, valor, alinea FROM dw_nota WHERE id_matricula = ANY(@m) AND (@comModulos OR COALESCE(modulo, '') = '') AND (@comNotas OR COALESCE(modulo, '') <> '')",
                                              "m", mats, "comModulos", modulos, "comNotas", notas).Rows
                    porMatricula(DwSql.Int(r, "id_matricula")).Notas.Add(New Nota With {.Disciplina = DwSql.Str(r, "disciplina"), .Sigla = DwSql.Str(r, "sigla"), .Modulo = DwSql.Str(r, "modulo"), .ModuloNome = DwSql.Str(r, "modulo_nome"),
                        .Periodo = CType(DwSql.Int(r, "periodo"), PeriodsEnum), .Valor = DwSql.Str(r, "valor"), .Alinea = DwSql.Bool(r, "alinea")})
                Next
            End If

            ' The faltas flag brings in both absences and behaviour records.
            If faltas Then
                For Each r As DataRow In DwSql.Q("SELECT id, id_matricula, disciplina, sigla, modulo, data, periodo, tipo, tempos FROM dw_falta WHERE id_matricula = ANY(@m)", "m", mats).Rows
                    ' Each absence takes the loader's school year, which Student.ContaFaltas and
                    ' ContaFaltasDisciplinas compare with the year they are given.
                    porMatricula(DwSql.Int(r, "id_matricula")).Faltas.Add(New Falta With {.Id = DwSql.Int(r, "id"), .Disciplina = DwSql.Str(r, "disciplina"), .Sigla = DwSql.Str(r, "sigla"),
                        .Modulo = DwSql.Str(r, "modulo"), .Data = DwSql.Dat(r, "data"), .Periodo = CType(DwSql.Int(r, "periodo"), PeriodsEnum), .AnoLetivo = _anoLetivo,
                        .Tipo = CType(DwSql.Int(r, "tipo"), AbsenceTypeEnum), .Tempos = DwSql.Int(r, "tempos")})
                Next
                For Each r As DataRow In DwSql.Q("SELECT id_matricula, data, positivo, descricao FROM dw_comportamento WHERE id_matricula = ANY(@m)", "m", mats).Rows
                    porMatricula(DwSql.Int(r, "id_matricula")).Comportamentos.Add(New Comportamento With {.Data = DwSql.Dat(r, "data"), .Positivo = DwSql.Bool(r, "positivo"), .Descricao = DwSql.Str(r, "descricao")})
                Next
            End If

            ' Lessons given and planned, and the absence limits below, are always read for the
            ' kept classes, whatever the flags say.
            For Each r As DataRow In DwSql.Q("SELECT id_turma, disciplina, modulo, periodo, previstas, dadas FROM dw_aulas WHERE id_turma = ANY(@ids)", "ids", ids).Rows
                wh.Aulas.Add(New AulasTurma With {.IDClasse = DwSql.Str(r, "id_turma"), .Disciplina = DwSql.Str(r, "disciplina"), .Modulo = DwSql.Str(r, "modulo"),
                             .Periodo = CType(DwSql.Int(r, "periodo"), PeriodsEnum), .Previstas = DwSql.Int(r, "previstas"), .Dadas = DwSql.Int(r, "dadas")})
            Next
            For Each r As DataRow In DwSql.Q("SELECT id_turma, disciplina, periodo, maximo FROM dw_limite_faltas WHERE id_turma = ANY(@ids)", "ids", ids).Rows
                wh.LimitesFaltas.Add(New LimiteFaltas With {.IDClasse = DwSql.Str(r, "id_turma"), .Disciplina = DwSql.Str(r, "disciplina"),
                                     .Periodo = CType(DwSql.Int(r, "periodo"), PeriodsEnum), .Maximo = DwSql.Int(r, "maximo")})
            Next
            ' Students, lessons and limits are held in flat lists tied to their class by IDClasse;
            ' only subjects are nested inside Classe.
            Return wh
        End Function

        ''' <summary>
        ''' The order of the tests decides the flag. The professional kind of teaching wins over the
        ''' year, then the CEF, vocational, pre-school and secondary year sets are checked. Anything
        ''' left counts as basic. For example, a professional class in a secondary year follows
        ''' profissional, not secundario.
        ''' </summary>
        Private Shared Function Escolhida(lvl As LevelEnum, tipo As TipoEnsino, profissional As Boolean, cef As Boolean, vocacional As Boolean, preEscolar As Boolean, secundario As Boolean, basico As Boolean) As Boolean
            If tipo = TipoEnsino.Profissional Then Return profissional
            If LevelEnum.AnosCEF.Contains(lvl) Then Return cef
            If LevelEnum.AnosVocacional.Contains(lvl) Then Return vocacional
            If LevelEnum.AnosPre.Contains(lvl) Then Return preEscolar
            If LevelEnum.AnosSecundario.Contains(lvl) Then Return secundario
            Return basico
        End Function

        ''' <summary>
        ''' The grade bands of a scale, from table dw_correspondencia_notas: BASICO (levels 1 to 5)
        ''' when basico is set, else SECUNDARIO (0 to 20); PROFISSIONAL for the professional
        ''' application.
        ''' </summary>
        Public Shared Function GetCorrespondenciaNotas(basico As Boolean, Optional app As AppItem = AppItem.Alunos) As List(Of ClassesNotas)
            ' The professional application always uses the PROFISSIONAL scale and ignores basico;
            ' otherwise basico picks BASICO, else SECUNDARIO.
            Dim escala = If(app = AppItem.InovarProfissional, "PROFISSIONAL", If(basico, "BASICO", "SECUNDARIO"))
            ' CorrespondenciaNotas runs its query on every call, so these bands are not kept
            ' between calls.
            Return DataWareHouseMemoryCache.CorrespondenciaNotas(escala)
        End Function

    End Class

    ''' <summary>The warehouses and grade bands already read, kept for the life of the program (a school year's warehouse is read once).</summary>
    Public NotInheritable Class DataWareHouseMemoryCache

        ''' <summary>
        ''' The private constructor stops instances from being made; only the shared members are
        ''' used.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The lock guards every read and write of _whs, which is shared by all threads.
        ''' </summary>
        Private Shared ReadOnly _lock As New Object
        Private Shared ReadOnly _whs As New Dictionary(Of String, WareHouse)

        ''' <summary>The whole warehouse of the school year (every year and teaching, with grades and absences).</summary>
        Public Shared Function GetWH(anoLetivo As Integer, acores As Boolean, nif As String) As WareHouse
            ' The key joins the three loader inputs. For example, year 2023 with acores False and
            ' nif "X" gives "2023|False|X", so each combination is loaded separately.
            Dim key = anoLetivo & "|" & acores & "|" & nif
            SyncLock _lock
                Dim wh As WareHouse = Nothing
                ' On a hit, the same WareHouse object is returned to every caller, so changes made
                ' by one caller are seen by the others.
                If _whs.TryGetValue(key, wh) Then Return wh
            End SyncLock
            ' The load runs outside the lock so other keys are not blocked during the reads. It
            ' sets every flag and passes no years, so it reads all classes, grades, modules and
            ' absences. Two threads that miss the same key may both load it.
            Dim novo = New DataWareHouseLoader(anoLetivo, acores, nif).GetWareHouse(True, True, True, True, True, True, True, True, True)
            SyncLock _lock
                ' Storing by index, rather than with Add, lets a second loader of the same key
                ' overwrite the first without throwing.
                _whs(key) = novo
            End SyncLock
            Return novo
        End Function

        ''' <summary>The grade bands of a scale (BASICO, SECUNDARIO, PROFISSIONAL), in their order.</summary>
        Public Shared Function CorrespondenciaNotas(escala As String) As List(Of ClassesNotas)
            ' Each band's Gama holds the whole grades from its minimum to its maximum, as written.
            Return DwSql.Q("SELECT id, ordem, minimo, maximo, descricao FROM dw_correspondencia_notas WHERE escala = @e ORDER BY ordem, minimo", "e", escala).Rows.Cast(Of DataRow)().
                Select(Function(r) New ClassesNotas With {.Id = DwSql.Int(r, "id"), .Ordem = DwSql.Int(r, "ordem"), .Minimo = CDbl(r("minimo")), .Maximo = CDbl(r("maximo")),
                                                          .Descricao = DwSql.Str(r, "descricao"), .Nome = DwSql.Str(r, "descricao"),
                                                          .Gama = Enumerable.Range(CInt(Math.Ceiling(CDbl(r("minimo")))), Math.Max(0, CInt(Math.Floor(CDbl(r("maximo")))) - CInt(Math.Ceiling(CDbl(r("minimo")))) + 1)).Select(Function(v) v.ToString()).ToList()}).ToList()
        End Function

        ''' <summary>The exam subjects of a school year, from table dw_prova (by year key).</summary>
        Public Shared Function GetCorrespondencia(level As LevelEnum) As List(Of DisciplinaTurma)
            ' The exam subjects are matched on the year's key and read fresh from dw_prova on each
            ' call.
            Return DwSql.Q("SELECT nome, sigla, ordem FROM dw_prova WHERE id_ano = @a ORDER BY ordem, nome", "a", level.ID).Rows.Cast(Of DataRow)().
                Select(Function(r) New DisciplinaTurma With {.Nome = DwSql.Str(r, "nome"), .Sigla = DwSql.Str(r, "sigla"), .Ordem = DwSql.Int(r, "ordem")}).ToList()
        End Function

    End Class

End Namespace
