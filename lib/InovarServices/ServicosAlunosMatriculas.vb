Imports InovarServices.DALDTOs

Namespace InovarServices.GLOBAL_

    Partial Public Class UtilService

        ''' <summary>A number written with "," or "." as decimal mark; 0 when it is no number.</summary>
        Public Shared Function CDouble(valor As Object) As Double
            Return EnsinoBasico.UtilService.CDouble(valor)
        End Function

    End Class

    Partial Public Class AnoLectivoService

        ''' <summary>The term (1 to 3) of a school year that a date falls in; 0 when it falls in none.</summary>
        Public Function DaPeriodo(anoLectivo As Integer, data As Date) As Integer
            Return Db.Int("SELECT CASE WHEN @d BETWEEN p1datainicio::date AND p1datafim::date THEN 1 WHEN @d BETWEEN p2datainicio::date AND p2datafim::date THEN 2 " &
                          "WHEN @d BETWEEN p3datainicio::date AND p3datafim::date THEN 3 ELSE 0 END FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo LIMIT 1",
                          "a", anoLectivo, "d", data.Date)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class UtilService

        ''' <summary>A grade in Portuguese words, to one decimal place.</summary>
        Public Function DaNotaPorExtenso(nota As Double) As String
            Return New GLOBAL_.UtilService().DaNotaPorExtenso(nota)
        End Function

        ''' <summary>A grade or other value written in Portuguese words.</summary>
        Public Function PorExtenso(valor As Object) As String
            Return New GLOBAL_.UtilService().PorExtenso(valor)
        End Function

        ''' <summary>The kinds of identification document (key, name) as printed on certificates and diplomas.</summary>
        Public Function DaTiposIdentificacaoParaImpressao() As Dictionary(Of Integer, String)
            Return New GLOBAL_.UtilService().DaTiposIdentificacaoParaImpressao()
        End Function

        ''' <summary>A value converted to T; the value given when it is missing or cannot be converted.</summary>
        Public Function TryGetValue(Of T)(valor As Object, valorSeInvalido As T) As T
            If valor Is Nothing OrElse IsDBNull(valor) Then Return valorSeInvalido
            Try
                If TypeOf valor Is String AndAlso CStr(valor).Trim() = "" AndAlso GetType(T) IsNot GetType(String) Then Return valorSeInvalido
                Return CType(Convert.ChangeType(valor, GetType(T), Globalization.CultureInfo.InvariantCulture), T)
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                Return valorSeInvalido
            End Try
        End Function

    End Class

    Partial Public Class ImpressoesService

        ''' <summary>A pupil's latest photograph; Nothing when he has none.</summary>
        Public Function DaFotoAluno(pkAluno As Integer) As Byte()
            Return New AlunoService().DaFoto(pkAluno)
        End Function

    End Class

    Partial Public Class AlunoService

        ''' <summary>A pupil's address as printed: residence, postal code and locality.</summary>
        Public Function GetMorada(pkAluno As Integer) As String
            Dim dt = Db.Q("SELECT coalesce(i.residencia, '') AS residencia, coalesce(cp.cp4, '') AS cp4, coalesce(cp.cp3, '') AS cp3, coalesce(cp.localidade, '') AS localidade " &
                          "FROM identaluno i LEFT JOIN codigopostal cp ON cp.pk_codigopostal = i.fk_codigopostal WHERE i.pk_identaluno = @a", "a", pkAluno)
            If dt.Rows.Count = 0 Then Return ""
            Dim r = dt.Rows(0)
            Dim cp = If(Db.Str(r, "cp4") <> "", Db.Str(r, "cp4") & If(Db.Str(r, "cp3") <> "", "-" & Db.Str(r, "cp3"), "") & " " & Db.Str(r, "localidade"), Db.Str(r, "localidade")).Trim()
            Return String.Join(", ", {Db.Str(r, "residencia").Trim(), cp}.Where(Function(s) s <> ""))
        End Function

        ''' <summary>The names of the pupils given, by key.</summary>
        Public Shared Function DaNomesPelosIDsAlunos(idsAlunos As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Return Db.Q("SELECT pk_identaluno, coalesce(nome, '') AS nome FROM identaluno WHERE pk_identaluno = ANY(@a)", "a", Db.Arr(idsAlunos)) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_identaluno"), Function(r) Db.Str(r, "nome"))
        End Function

        ''' <summary>The process numbers of the pupils given, by key.</summary>
        Public Shared Function ProcessoPelosIDsAlunos(idsAlunos As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
            Return Db.Q("SELECT pk_identaluno, coalesce(numeroprocesso, 0) AS processo FROM identaluno WHERE pk_identaluno = ANY(@a)", "a", Db.Arr(idsAlunos)) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_identaluno"), Function(r) Db.I(r, "processo"))
        End Function

    End Class

    ''' <summary>What a pupil's enrolment in a school year says about the artistic education he follows.</summary>
    Partial Public Class DTODadosMatriculaAnoLectivo
        Public Property IdMatricula As Integer
        Public Property AlunoComEnsinoArticulado As Boolean
        Public Property EnsinoArtisticoIntegrado As Boolean
        Public Property EnsinoArtisticoSupletivo As Boolean
    End Class

    Partial Public Class MatriculaService

        ''' <summary>The pupil's latest enrolment in a class of the school year; 0 when none.</summary>
        Public Function DaIDMatriculaPeloAnoLectivo(pkAluno As Integer, anoLectivo As Integer) As Integer
            Return Db.Int("SELECT m.pk_matricula FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = @a AND t.anolectivo = @y ORDER BY m.pk_matricula DESC LIMIT 1",
                          "a", pkAluno, "y", anoLectivo)
        End Function

        ''' <summary>The pupil's enrolment of the school year with its artistic-education flags (all false when none).</summary>
        Public Function DaDadosMatriculaPeloAnoLectivo(pkAluno As Integer, anoLectivo As Integer) As DTODadosMatriculaAnoLectivo
            Dim dto As New DTODadosMatriculaAnoLectivo
            Dim dt = Db.Q("SELECT m.pk_matricula, coalesce(m.ensinoarticulado, false) AS art, coalesce(m.ensinoartisticointegrado, false) AS integ, " &
                          "coalesce(m.ensinoartisticosupletivo, false) AS suplet FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                          "WHERE m.fk_aluno = @a AND t.anolectivo = @y ORDER BY m.pk_matricula DESC LIMIT 1", "a", pkAluno, "y", anoLectivo)
            If dt.Rows.Count = 0 Then Return dto
            Dim r = dt.Rows(0)
            dto.IdMatricula = Db.I(r, "pk_matricula") : dto.AlunoComEnsinoArticulado = Db.B(r, "art")
            dto.EnsinoArtisticoIntegrado = Db.B(r, "integ") : dto.EnsinoArtisticoSupletivo = Db.B(r, "suplet")
            Return dto
        End Function

        ''' <summary>Whether the enrolment (of a CEF course) ends with a school certificate only, not a qualification.</summary>
        Public Function VerificaAlunoCertificadoEscolar(pkMatricula As Integer) As Boolean
            Return Db.Int("SELECT count(*) FROM matricula WHERE pk_matricula = @m AND coalesce(certificadoescolar, false)", "m", pkMatricula) > 0
        End Function

        ''' <summary>The guardian of the pupil's latest enrolment at the given level of education; an empty one when none.</summary>
        Public Function DaMaxEncarregadoEducacao(pkAluno As Integer, nivel As NivelEnsino) As DTOEncEducacao
            Dim pk = Db.Int("SELECT coalesce(m.fk_encarregadoeducacao, 0) FROM matricula m LEFT JOIN turma t ON t.pk_turma = m.fk_turma " &
                            "LEFT JOIN nivelensinoano na ON na.fk_ano = t.fk_ano WHERE m.fk_aluno = @a AND coalesce(m.fk_encarregadoeducacao, 0) <> 0 " &
                            "ORDER BY (na.fk_nivelensino = @n) DESC NULLS LAST, t.anolectivo DESC NULLS LAST, m.pk_matricula DESC LIMIT 1", "a", pkAluno, "n", CInt(nivel))
            Return DaDadosEncarregadoEducacao(pk)
        End Function

    End Class

    ''' <summary>An enrolment with its situation.</summary>
    Partial Public Class DTOMatriculaSituacao
        Public Property IdMatricula As Integer
        Public Property IdSituacao As Integer
        Public Property Situacao As String = ""
    End Class

    Partial Public Class MatriculasNovoLayoutService

        ''' <summary>The enrolments of a class (key) with their pupils (value).</summary>
        Public Shared Function DaListaAlunosTurmaDicionario(idTurma As Integer) As Dictionary(Of Integer, Integer)
            Return Db.Q("SELECT pk_matricula, fk_aluno FROM matricula WHERE fk_turma = @t ORDER BY coalesce(numero, 0), pk_matricula", "t", idTurma) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_matricula"), Function(r) Db.I(r, "fk_aluno"))
        End Function

        ''' <summary>The situation of each enrolment given.</summary>
        Public Function DaListaSituacaoDaMatricula(idsMatriculas As IEnumerable(Of Integer)) As List(Of DTOMatriculaSituacao)
            Return Db.Q("SELECT m.pk_matricula, coalesce(m.fk_situacaodamatricula, 0) AS sit, coalesce(s.descricao, '') AS descricao FROM matricula m " &
                        "LEFT JOIN situacaodamatricula s ON s.pk_situacaodamatricula = m.fk_situacaodamatricula WHERE m.pk_matricula = ANY(@m)", "m", Db.Arr(idsMatriculas)) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOMatriculaSituacao With {.IdMatricula = Db.I(r, "pk_matricula"), .IdSituacao = Db.I(r, "sit"), .Situacao = Db.Str(r, "descricao")}).ToList()
        End Function

    End Class

End Namespace

Namespace InovarServices.Semestres

    Partial Public Class MomentosAvaliacaoHelper

        ''' <summary>The class's latest main moment that has begun (the first one when none has); Nothing when the class has no moments.</summary>
        Public Shared Function GetLastMomento(pkTurma As Integer) As InovarDal.IdentOrmModel.OrganizacaoPeriodo
            Dim cfg = GetConfig(pkTurma, InovarMais.Core.Shared.AppItem.EnsinoBasico)
            Dim ps = Principais(If(cfg Is Nothing, Nothing, cfg.Periodos))
            If ps.Count = 0 Then Return Nothing
            Return If(ps.LastOrDefault(Function(p) p.Inicio <= Date.Today), ps.First())
        End Function

    End Class

End Namespace

Namespace InovarServices.Angola

    Public Module AngolaExtensions

        ''' <summary>The text of an Angolan school year.</summary>
        <Runtime.CompilerServices.Extension>
        Public Function GetRealAnoLetivo(ano As Integer) As String
            Return AngolaHelper.GetRealAnoLetivo(ano)
        End Function

    End Module

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class UtilService

        ''' <summary>The items in consecutive pages of at most tamanho items.</summary>
        Public Function GetSplittedList(Of T)(itens As IEnumerable(Of T), tamanho As Integer) As List(Of List(Of T))
            Return New GLOBAL_.UtilService().GetSplittedList(Of T)(itens, tamanho)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class TurmaService

        ''' <summary>The name of the school of a class, as printed.</summary>
        Public Function DataEscolaDaTurma(idTurma As Integer) As String
            Dim o = Db.S("SELECT coalesce(nullif(e.nomeimpressao, ''), e.nomeescola, '') FROM turma t JOIN escola e ON e.pk_escola = t.fk_escola WHERE t.pk_turma = @t", "t", idTurma)
            Return If(o Is Nothing OrElse IsDBNull(o), "", CStr(o))
        End Function

        ''' <summary>The subject of a line of a class's curricular offer; an empty one when not found.</summary>
        Public Function DaNomeDisciplinaPelaOfertaCurricular(pkOfertaCurricular As Integer) As DTODisciplina
            Dim dt = Db.Q("SELECT coalesce(d.nomeextenso, d.nome, '') AS nome, coalesce(d.fk_tipodisciplina, 0) AS tipo FROM ofertacurricular oc " &
                          "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                          "WHERE oc.pk_ofertacurricular = @o", "o", pkOfertaCurricular)
            If dt.Rows.Count = 0 Then Return New DTODisciplina
            Return New DTODisciplina With {.NomeExtenso = Db.Str(dt.Rows(0), "nome"), .FK_TipoDisciplina = Db.I(dt.Rows(0), "tipo")}
        End Function

    End Class

    Partial Public Class CurriculosService

        ''' <summary>The kind of evaluation of a subject of the curricular matrix (matrizcurricular.fk_tipoavaliacao, else the level's default); 0 when none.</summary>
        Public Function DaIDTipoAvaliacaoDisciplina(idMatrizCurricular As Integer, idNivel As Integer) As Integer
            Return Db.Int("SELECT coalesce(mc.fk_tipoavaliacao, (SELECT min(ta.pk_tipoavaliacao) FROM tipoavaliacao ta WHERE ta.fk_nivelensino = @n), 0) " &
                          "FROM matrizcurricular mc WHERE mc.pk_matrizcurricular = @m", "m", idMatrizCurricular, "n", idNivel)
        End Function

    End Class

    ''' <summary>A pupil whose identification document has expired or expires soon.</summary>
    Partial Public Class DTOAlunoDocumentoCaducado
        Public Property Processo As Integer
        Public Property Nome As String = ""
        Public Property Turma As String = ""
        Public Property Curso As String = ""
        Public Property Documento As String = ""
        Public Property Validade As Date
        Public Property Caducado As Boolean
    End Class

    ''' <summary>The pupils enrolled (active) in a school year.</summary>
    Partial Public Class AlunosAtivosService

        ''' <summary>Days ahead in which a document is said to expire soon.</summary>
        Public Const DiasAviso As Integer = 60

        ''' <summary>
        ''' The active pupils of the school year whose identification document expired or expires in
        ''' the next DiasAviso days, by class and name; the classes of the professional courses and of
        ''' adult (recorrente) education only when the school has them.
        ''' </summary>
        Public Shared Function DaAlunosAtivosCC(temProfissional As Boolean, temRecorrente As Boolean, anoLectivo As Integer) As List(Of DTOAlunoDocumentoCaducado)
            Return Db.Q("SELECT DISTINCT coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, coalesce(t.designacao, '') AS turma, coalesce(c.nome, '') AS curso, " &
                        "coalesce(nullif(i.outrodocident, ''), i.bi::text, '') AS doc, i.validadedocident AS validade FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                        "JOIN identaluno i ON i.pk_identaluno = m.fk_aluno LEFT JOIN curso c ON c.pk_curso = t.fk_curso " &
                        "WHERE t.anolectivo = @a AND coalesce(m.fk_situacaodamatricula, 1) = 1 AND i.validadedocident IS NOT NULL AND i.validadedocident::date <= @limite " &
                        "AND (@prof OR NOT coalesce(t.profissional, false)) AND (@rec OR NOT coalesce(t.recorrente, false)) ORDER BY turma, nome",
                        "a", anoLectivo, "limite", Date.Today.AddDays(DiasAviso), "prof", temProfissional, "rec", temRecorrente) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunoDocumentoCaducado With {
                    .Processo = Db.I(r, "processo"), .Nome = Db.Str(r, "nome"), .Turma = Db.Str(r, "turma"), .Curso = Db.Str(r, "curso"),
                    .Documento = Db.Str(r, "doc"), .Validade = Db.D(r, "validade"), .Caducado = Db.D(r, "validade").Date < Date.Today}).ToList()
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    ''' <summary>A pupil's enrolment of a school year that ended with a transfer: its key (0 when none), the school he went to and the date.</summary>
    Partial Public Class DTOMatriculaMovida
        Public Property PK_MatriculaTransferida As Integer
        Public Property NomeEscola As String = ""
        Public Property DataSituacao As Date
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class MatriculasNovoLayoutService

        ''' <summary>The observations written in the enrolments given, in their order, joined by "; ".</summary>
        Public Function DaObservacoesMatricula(idsMatriculas As List(Of Integer)) As String
            Dim ids = If(idsMatriculas, New List(Of Integer))
            Dim obs = Db.Q("SELECT pk_matricula, trim(observacoes) AS observacoes FROM matricula WHERE pk_matricula = ANY(@m) AND coalesce(trim(observacoes), '') <> ''", "m", Db.Arr(ids)) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_matricula"), Function(r) Db.Str(r, "observacoes"))
            Return String.Join("; ", ids.Distinct().Where(Function(i) obs.ContainsKey(i)).Select(Function(i) obs(i)))
        End Function

        ''' <summary>The pupil's latest enrolment of the school year whose situation is a transfer (situacaodamatricula 3 or described as such), with the destination school.</summary>
        Public Function DaSituacaoAlunoSeTransferido(pkAluno As Integer, anoLectivo As Integer) As DTOMatriculaMovida
            Dim dto As New DTOMatriculaMovida
            Dim dt = Db.Q("SELECT m.pk_matricula, coalesce(m.escoladestino, '') AS escola, m.datasituacao FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                          "LEFT JOIN situacaodamatricula s ON s.pk_situacaodamatricula = m.fk_situacaodamatricula WHERE m.fk_aluno = @a AND t.anolectivo = @y " &
                          "AND (m.fk_situacaodamatricula = 3 OR s.descricao ILIKE 'transf%') ORDER BY m.pk_matricula DESC LIMIT 1", "a", pkAluno, "y", anoLectivo)
            If dt.Rows.Count = 0 Then Return dto
            dto.PK_MatriculaTransferida = Db.I(dt.Rows(0), "pk_matricula") : dto.NomeEscola = Db.Str(dt.Rows(0), "escola") : dto.DataSituacao = Db.D(dt.Rows(0), "datasituacao")
            Return dto
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The lessons planned and given (A02) of each subject of a class in a term (aulasturma):
        ''' Disciplina, Professor (the teachers linked to the class and subject), AulasPrevistas,
        ''' AulasDadas and Diferenca, in the matrix's order.
        ''' </summary>
        Public Function ImprimeMapaA02(anoLectivo As Integer, pkTurma As Integer, periodo As Integer) As DataTable
            Return AulasA02(pkTurma, periodo)
        End Function

        Friend Shared Function AulasA02(pkTurma As Integer, periodo As Integer) As DataTable
            Dim dt = Db.Q("SELECT coalesce(d.nomeextenso, d.nome, '') AS ""Disciplina"", coalesce((SELECT string_agg(DISTINCT p.nome, ', ') FROM ligacaoprofessorturma l " &
                          "JOIN professor p ON p.pk_professor = l.fk_professor WHERE l.fk_turma = oc.fk_turma AND l.fk_disciplina = mc.fk_disciplina), '') AS ""Professor"", " &
                          "coalesce((SELECT sum(a.previstas) FROM aulasturma a WHERE a.fk_turma = oc.fk_turma AND a.fk_disciplina = mc.fk_disciplina AND a.periodo = @p), 0)::int AS ""AulasPrevistas"", " &
                          "coalesce((SELECT sum(a.dadas) FROM aulasturma a WHERE a.fk_turma = oc.fk_turma AND a.fk_disciplina = mc.fk_disciplina AND a.periodo = @p), 0)::int AS ""AulasDadas"" " &
                          "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                          "WHERE oc.fk_turma = @t ORDER BY mc.ordem, d.nomeextenso", "t", pkTurma, "p", periodo)
            dt.TableName = "A02"
            dt.Columns.Add("Diferenca", GetType(Integer))
            For Each r As DataRow In dt.Rows
                r("Diferenca") = CInt(r("AulasDadas")) - CInt(r("AulasPrevistas"))
            Next
            Return dt
        End Function

    End Class

End Namespace

Namespace InovarServices.Semestres

    ''' <summary>The lessons planned and given of a class in an evaluation moment of its organisation of the year (A02 for schools with semesters).</summary>
    Public NotInheritable Class AO2

        ''' <summary>As ImprimeMapaA02, for the classic term of the moment (its own term when the moment is one).</summary>
        Public Shared Function GetDados(anoLectivo As Integer, pkTurma As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo) As DataTable
            Dim p = If(momento Is Nothing, 1, If(momento.PeriodoClassico > 0, momento.PeriodoClassico, momento.Id))
            Return EnsinoBasico.ImpressoesService.AulasA02(pkTurma, p)
        End Function

    End Class

End Namespace
