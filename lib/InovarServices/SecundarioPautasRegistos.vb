Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico.Impressao

Namespace InovarServices.DALDTOs

    ''' <summary>A subject of a secondary class (or of its articulated teaching).</summary>
    Partial Public Class DTODisciplinasTurmaSecundario
        Inherits DTODisciplinasTurma
        Public Property Fk_TipoDisciplina As Integer
    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario

    Partial Public Class TurmaService

        ''' <summary>
        ''' Shared by the secondary subject list of TurmaService and the articulated list of
        ''' ImpressoesService, which differ only in the articulado flag; each row of the query
        ''' becomes one DTO, in the query's order.
        ''' </summary>
        Friend Shared Function DisciplinasSecundario(pkTurma As Integer, articulado As Boolean) As List(Of DTODisciplinasTurmaSecundario)
            ' A null ensinoarticulado counts as false, so such rows appear only in the
            ' non-articulated list. Names fall back from nomeextenso to nome to an empty string,
            ' and rows sort by the matrix order, then by full name. PK_Disciplina and
            ' FK_Disciplina both receive pk_disciplina, so callers that read either one get the
            ' subject id. When the short name is empty, Abreviatura takes the full name instead:
            ' sigla '' with nome 'Física' gives "Física".
            Return Db.Q("SELECT d.pk_disciplina, oc.pk_ofertacurricular, coalesce(d.nomeextenso, d.nome, '') AS nome, coalesce(d.nomereduzido, '') AS sigla, " &
                        "coalesce(mc.fk_grupoopcaodisciplinar, 0) AS grupo, coalesce(mc.ordem, 0) AS ordem, coalesce(d.fk_tipodisciplina, 0) AS tipo FROM ofertacurricular oc " &
                        "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                        "WHERE oc.fk_turma = @t AND coalesce(mc.ensinoarticulado, false) = @a ORDER BY mc.ordem, d.nomeextenso", "t", pkTurma, "a", articulado) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTODisciplinasTurmaSecundario With {
                    .PK_Disciplina = Db.I(r, "pk_disciplina"), .FK_Disciplina = Db.I(r, "pk_disciplina"), .FK_OfertaCurricular = Db.I(r, "pk_ofertacurricular"),
                    .Nome = Db.Str(r, "nome"), .Disciplina = Db.Str(r, "nome"), .Abreviatura = If(Db.Str(r, "sigla") <> "", Db.Str(r, "sigla"), Db.Str(r, "nome")),
                    .Fk_GrupoOpcaoDisciplinar = Db.I(r, "grupo"), .Ordem = Db.I(r, "ordem"), .EnsinoArticulado = articulado, .Fk_TipoDisciplina = Db.I(r, "tipo")}).ToList()
        End Function

        ''' <summary>The subjects of a secondary class (not those of articulated teaching), in the matrix's order.</summary>
        Public Function DaListaDisciplinasTurmaSecundario(pkTurma As Integer, fkAno As Integer) As List(Of DTODisciplinasTurmaSecundario)
            ' Always the non-articulated subjects; the articulated ones come from
            ' DaListaDisciplinasEnsinoArticuladoDaTurma.
            Return DisciplinasSecundario(pkTurma, False)
        End Function

    End Class

    Partial Public Class SecundarioService

        ''' <summary>The school years (turma.fk_ano) of the classes of a course whose curricular matrix has the subject (of the kind given, any when 0).</summary>
        Public Function DaListaAnosQueDisciplinaNaoTem(pkCurso As Integer, pkDisciplina As Integer, fkTipoDisciplina As Integer) As List(Of Integer)
            ' A @k of 0 switches off the type test. A subject whose type is null is coalesced to
            ' 0, so it matches only then. Classes without a school year are left out, and DISTINCT
            ' with ORDER BY gives each year once, ascending: classes in years 11, 10, 11 give {10,
            ' 11}.
            Return Db.Ints("SELECT DISTINCT t.fk_ano FROM turma t JOIN ofertacurricular oc ON oc.fk_turma = t.pk_turma JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                           "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE t.fk_curso = @c AND mc.fk_disciplina = @d AND (@k = 0 OR coalesce(d.fk_tipodisciplina, 0) = @k) " &
                           "AND t.fk_ano IS NOT NULL ORDER BY t.fk_ano", "c", pkCurso, "d", pkDisciplina, "k", fkTipoDisciplina)
        End Function

    End Class

    Partial Public Class ImpressoesService

        ''' <summary>The sheet of the annotations of the terminal subjects of a class (S14): the grade sheet of the subjects given, with final grades and annotations.</summary>
        Public Function ImprimirMapa014(pkTurma As Integer, disciplinas As List(Of DTODisciplinasTurmaSecundario), anoLectivo As Integer, numeroProcesso As Boolean, alfabetica As Boolean) As DataTable
            ' Uses the S07 sheet with final grades and annotations on, shifts off and full pupil
            ' names, so Periodo is S07's fixed third term.
            Return New Impressao.S07().Listar(pkTurma, disciplinas, anoLectivo, numeroProcesso, alfabetica, True, True, False, False)
        End Function

        ''' <summary>The subjects of articulated teaching of a class.</summary>
        Public Function DaListaDisciplinasEnsinoArticuladoDaTurma(pkTurma As Integer) As List(Of DTODisciplinasTurmaSecundario)
            ' The same query as the class's secondary list, but with only the matrix lines marked
            ' as articulated teaching.
            Return TurmaService.DisciplinasSecundario(pkTurma, True)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario.Impressao

    ''' <summary>
    ''' The grade sheet (pauta) of a secondary class: per pupil the grade of each subject of the
    ''' list (DiscN, absences, final grade CFN at the end of the year), FK_Aluno, FK_Matricula,
    ''' Situacao and AlunosMatriculadosDiscN (whether he is enrolled in subject N: the enrolment has
    ''' no row in matriculadisciplinaanulada for it).
    ''' </summary>
    Public Class S07

        ''' <summary>
        ''' Read once by Pauta into the options it passes to PautaTurma.Pauta. S07 always gives the
        ''' third term, and S07A overrides it with the active term.
        ''' </summary>
        Protected Overridable ReadOnly Property Periodo As Integer
            Get
                Return 3
            End Get
        End Property

        Public Function Listar(pkTurma As Integer, disciplinas As List(Of DTODisciplinasTurmaSecundario), anoLectivo As Integer, numeroProcesso As Boolean, alfabetica As Boolean,
                               comCF As Boolean, comAverbamento As Boolean, mostrarTurnos As Boolean, nomeAbreviado As Boolean) As DataTable
            ' Passes the flags straight on to Pauta.
            Return Pauta(pkTurma, disciplinas, numeroProcesso, alfabetica, comCF, comAverbamento, nomeAbreviado)
        End Function

        ''' <summary>
        ''' Builds the sheet from PautaTurma.Pauta, then adds per-pupil ids and one enrolment flag
        ''' per subject, in the order of the subject list.
        ''' </summary>
        Protected Function Pauta(pkTurma As Integer, disciplinas As List(Of DTODisciplinasTurmaSecundario), numeroProcesso As Boolean, alfabetica As Boolean,
                                 comCF As Boolean, comAverbamento As Boolean, nomeAbreviado As Boolean) As DataTable
            ' A null list is treated as empty, so no AlunosMatriculadosDisc columns are added and
            ' the inner loops run zero times.
            disciplinas = If(disciplinas, New List(Of DTODisciplinasTurmaSecundario))
            ' Periodo goes through the overridable property here, which is how S07A produces the
            ' active term's sheet instead of the third.
            Dim o As New PautaTurma.Opcoes With {.PkTurma = pkTurma, .Periodo = Periodo, .NumProcesso = numeroProcesso, .Alfabetica = alfabetica, .ComCF = comCF,
                                              .ComAverbamento = comAverbamento, .FormatoNome = If(nomeAbreviado, FormatoNomeAluno.Abreviado, FormatoNomeAluno.Completo)}
            Dim dt = PautaTurma.Pauta(o, disciplinas)
            ' These two columns are added only when absent, so a table that already has them keeps
            ' its own. They are then filled from PK_Aluno and PK_Matricula, which the table is
            ' expected to hold.
            If Not dt.Columns.Contains("FK_Aluno") Then dt.Columns.Add("FK_Aluno", GetType(Integer))
            If Not dt.Columns.Contains("FK_Matricula") Then dt.Columns.Add("FK_Matricula", GetType(Integer))
            ' Column numbers start at 1 and follow the list's index: AlunosMatriculadosDisc1 is
            ' disciplinas(0). No existence check is made here, and DataTable rejects a duplicate
            ' column name.
            For ix = 1 To disciplinas.Count
                dt.Columns.Add("AlunosMatriculadosDisc" & ix, GetType(Boolean))
            Next
            ' Cancelled subject enrolments of the whole class, loaded in one query so the per-row
            ' loop needs no further database reads.
            Dim anuladas As New HashSet(Of String)
            For Each r As DataRow In Db.Q("SELECT a.fk_matricula, a.fk_disciplina FROM matriculadisciplinaanulada a JOIN matricula m ON m.pk_matricula = a.fk_matricula WHERE m.fk_turma = @t",
                                          "t", pkTurma).Rows
                ' The key joins enrolment and subject ids with "|": enrolment 120 and subject 7
                ' give "120|7". The separator keeps pairs such as (1, 23) and (12, 3) apart.
                anuladas.Add(Db.I(r, "fk_matricula") & "|" & Db.I(r, "fk_disciplina"))
            Next
            For Each r As DataRow In dt.Rows
                ' Copies the primary keys into the FK_ columns, so both names carry the same ids.
                r("FK_Aluno") = r("PK_Aluno") : r("FK_Matricula") = r("PK_Matricula")
                For ix = 1 To disciplinas.Count
                    ' True unless the pair is in the cancelled set. The test uses PK_Disciplina,
                    ' which DisciplinasSecundario fills with the subject id, so a subject with no
                    ' cancellation row counts as enrolled.
                    r("AlunosMatriculadosDisc" & ix) = Not anuladas.Contains(CInt(r("PK_Matricula")) & "|" & disciplinas(ix - 1).PK_Disciplina)
                Next
            Next
            Return dt
        End Function

    End Class

    ''' <summary>The grade sheet of the terms before the last (the active term of the school year).</summary>
    Public Class S07A
        Inherits S07

        ''' <summary>
        ''' Queried on each read. Pauta reads it once per sheet.
        ''' </summary>
        Protected Overrides ReadOnly Property Periodo As Integer
            Get
                ' With no active school year, max() is null and coalesce gives 3.
                Dim p = Db.Int("SELECT coalesce(max(periodoactivo), 3) FROM anolectivo WHERE activo")
                ' Any value outside 1..3 falls back to 3: 0 or 5 becomes 3, and 2 stays 2.
                Return If(p < 1 OrElse p > 3, 3, p)
            End Get
        End Property

    End Class

    ''' <summary>The grade sheet with process number and age columns when asked.</summary>
    Public Class S07B
        Inherits S07

        ''' <summary>
        ''' Same parameter types as S07.Listar, so through an S07B reference this version is the one
        ''' called. Final grades and annotations are always on, whatever the caller wants.
        ''' </summary>
        Public Overloads Function Listar(pkTurma As Integer, disciplinas As List(Of DTODisciplinasTurmaSecundario), anoLectivo As Integer, numeroProcesso As Boolean, alfabetica As Boolean,
                                         mostraProcesso As Boolean, mostraIdade As Boolean, mostrarTurnos As Boolean, nomeAbreviado As Boolean) As DataTable
            Dim dt = Pauta(pkTurma, disciplinas, numeroProcesso, alfabetica, True, True, nomeAbreviado)
            If mostraIdade Then
                ' Pupils with no birth date, or no matching enrolment, keep DBNull in Idade.
                dt.Columns.Add("Idade", GetType(Integer))
                ' Maps enrolment id to birth date, skipping null dates before CDate so the
                ' conversion never sees DBNull.
                Dim nasc = Db.Q("SELECT m.pk_matricula, i.nascimento FROM matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t", "t", pkTurma) _
                    .Rows.Cast(Of DataRow)().Where(Function(r) Not IsDBNull(r("nascimento"))).ToDictionary(Function(r) Db.I(r, "pk_matricula"), Function(r) CDate(r("nascimento")))
                ' Ages are taken on 31 December of anoLectivo, so anoLectivo must be a valid year
                ' for the Date constructor when ages are asked.
                Dim ref = New Date(anoLectivo, 12, 31)
                For Each r As DataRow In dt.Rows
                    Dim n As Date
                    ' Years between, minus one if the birthday has not come by the reference date.
                    ' For anoLectivo 2020 and a birth on 15 June 2005: 2020 − 2005 = 15, and 15
                    ' June 2020 is not after 31 December, so 15.
                    If nasc.TryGetValue(CInt(r("PK_Matricula")), n) Then r("Idade") = ref.Year - n.Year - If(ref < n.AddYears(ref.Year - n.Year), 1, 0)
                Next
            End If
            ' The column is kept, so the sheet layout does not change; only its values are blanked
            ' to 0.
            If Not mostraProcesso AndAlso dt.Columns.Contains("NumeroProcesso") Then
                For Each r As DataRow In dt.Rows
                    r("NumeroProcesso") = 0
                Next
            End If
            Return dt
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario

    Partial Public Class ImpressoesService

        ''' <summary>A pupil of a class with the grade proposals of each subject and term.</summary>
        Public Class NotasPropostas

            ''' <summary>The proposals of a subject in a term: by the criteria (computed) and the teacher's.</summary>
            Public Class Proposta
                ''' <summary>
                ''' The term number stored in propostaavaliacao.periodo.
                ''' </summary>
                Public Property Periodo As Integer
                Public Property Disciplina As String = ""
                ''' <summary>
                ''' notacriterio of the proposal; empty when null.
                ''' </summary>
                Public Property PropostaCriterio As String = ""
                ''' <summary>
                ''' nota of the proposal; empty when null.
                ''' </summary>
                Public Property PropostaProfessor As String = ""
                ''' <summary>The grade given in the term (avaliacaodisciplina).</summary>
                Public Property Nota As String = ""
            End Class

            Public Property Pk_Matricula As Integer
            ''' <summary>
            ''' The class id, which ImprimirMapaA01C fills with its own pkTurma when the pupil table
            ''' has 0.
            ''' </summary>
            Public Property Pk_Turma As Integer
            Public Property NomeAluno As String = ""
            Public Property NumeroProcesso As Integer
            Public Property NumeroMatricula As Integer
            ''' <summary>
            ''' One entry per proposal found, sorted by term.
            ''' </summary>
            Public Property ListaDePropostas As New List(Of Proposta)
        End Class

        ''' <summary>The pupils of a class (enrolment, number, process, name) as the A01 maps list them.</summary>
        Public Function GetDadosAlunosMapaA01C(pkTurma As Integer) As DataTable
            ' The quoted aliases keep the mixed-case names that the other overload reads by name.
            ' Pupils without a class number get 0 and sort first, then by name.
            Return Db.Q("SELECT m.pk_matricula AS ""Pk_Matricula"", m.fk_turma AS ""Pk_Turma"", coalesce(m.numero, 0) AS ""NumeroMatricula"", " &
                        "coalesce(i.numeroprocesso, 0) AS ""NumeroProcesso"", coalesce(i.nome, '') AS ""NomeAluno"" FROM matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                        "WHERE m.fk_turma = @t ORDER BY coalesce(m.numero, 0), i.nome", "t", pkTurma)
        End Function

        ''' <summary>The grade proposals (propostaavaliacao) of the pupils of a class in the subjects given, up to a term.</summary>
        Public Function ImprimirMapaA01C(pkTurma As Integer, periodo As Integer, disciplinas As List(Of DTODisciplinasTurma), numeroProcesso As Boolean, anoLectivo As Integer,
                                         datasPeriodos As List(Of Date), alfabetica As Boolean, nomeAbreviado As Boolean) As List(Of NotasPropostas)
            Return ImprimirMapaA01C(GetDadosAlunosMapaA01C(pkTurma), pkTurma, periodo, disciplinas, numeroProcesso, anoLectivo, datasPeriodos, alfabetica, nomeAbreviado)
        End Function

        ''' <summary>The same, for the pupils given (table of GetDadosAlunosMapaA01C).</summary>
        Public Function ImprimirMapaA01C(alunos As DataTable, pkTurma As Integer, periodo As Integer, disciplinas As List(Of DTODisciplinasTurma), numeroProcesso As Boolean,
                                         anoLectivo As Integer, datasPeriodos As List(Of Date), alfabetica As Boolean, nomeAbreviado As Boolean) As List(Of NotasPropostas)
            Dim res As New List(Of NotasPropostas)
            ' A null table yields an empty list, not an error.
            If alunos Is Nothing Then Return res
            ' Each subject is identified by PK_Disciplina, or FK_Disciplina when that is 0, and
            ' zeros are dropped. PK 0 with FK 12 gives 12. An empty list makes ANY(@d) match
            ' nothing, so every pupil gets no proposals.
            Dim ids = If(disciplinas, New List(Of DTODisciplinasTurma)).Select(Function(d) If(d.PK_Disciplina <> 0, d.PK_Disciplina, d.FK_Disciplina)).Where(Function(x) x <> 0).ToList()
            ' Grouping by the same id lets duplicate subjects through without breaking
            ' ToDictionary; the first subject's name wins.
            Dim nomes = If(disciplinas, New List(Of DTODisciplinasTurma)).GroupBy(Function(d) If(d.PK_Disciplina <> 0, d.PK_Disciplina, d.FK_Disciplina)) _
                .ToDictionary(Function(g) g.Key, Function(g) g.First().Disciplina)
            For Each a As DataRow In alunos.Rows
                Dim n As New NotasPropostas With {.Pk_Matricula = Db.I(a, "Pk_Matricula"), .Pk_Turma = If(Db.I(a, "Pk_Turma") <> 0, Db.I(a, "Pk_Turma"), pkTurma),
                    .NomeAluno = Db.Str(a, "NomeAluno"), .NumeroProcesso = Db.I(a, "NumeroProcesso"), .NumeroMatricula = Db.I(a, "NumeroMatricula")}
                ' One query per pupil. periodo <= @p takes every term up to the one asked for, so
                ' 2 gives terms 1 and 2. Interim proposals are left out, and a null intercalar
                ' counts as final. Nota takes one avaliacaodisciplina grade for the same
                ' enrolment, subject and term, or '' when there is none.
                For Each p As DataRow In Db.Q("SELECT p.fk_disciplina, p.periodo, coalesce(p.notacriterio, '') AS criterio, coalesce(p.nota, '') AS nota, " &
                                              "coalesce((SELECT av.nota FROM avaliacaodisciplina av WHERE av.fk_matricula = p.fk_matricula AND av.fk_disciplina = p.fk_disciplina " &
                                              "AND av.periodo = p.periodo LIMIT 1), '') AS notafinal FROM propostaavaliacao p " &
                                              "WHERE p.fk_matricula = @m AND p.periodo <= @p AND NOT coalesce(p.intercalar, false) AND p.fk_disciplina = ANY(@d) ORDER BY p.periodo",
                                              "m", n.Pk_Matricula, "p", periodo, "d", Db.Arr(ids)).Rows
                    Dim nome As String = Nothing
                    ' When the id is not found, nome stays Nothing and becomes "" below.
                    nomes.TryGetValue(Db.I(p, "fk_disciplina"), nome)
                    n.ListaDePropostas.Add(New NotasPropostas.Proposta With {.Periodo = Db.I(p, "periodo"), .Disciplina = If(nome, ""),
                        .PropostaCriterio = Db.Str(p, "criterio"), .PropostaProfessor = Db.Str(p, "nota"), .Nota = Db.Str(p, "notafinal")})
                Next
                res.Add(n)
            Next
            Return res
        End Function

    End Class

End Namespace

Namespace InovarServices.Semestres

    ''' <summary>The grade proposals (A01C) of a class in an evaluation moment of its organisation of the year.</summary>
    Public NotInheritable Class AO1

        Public Shared Function ImprimeA01C(pkTurma As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, disciplinas As List(Of DTODisciplinasTurma),
                                           numeroProcesso As Boolean, anoLectivo As Integer, alfabetica As Boolean, nomeAbreviado As Boolean) As List(Of EnsinoSecundario.ImpressoesService.NotasPropostas)
            ' No moment gives term 3. Otherwise its PeriodoClassico is used when positive, and
            ' else its Id is passed on as the term bound for the proposals query.
            Dim p = If(momento Is Nothing, 3, If(momento.PeriodoClassico > 0, momento.PeriodoClassico, momento.Id))
            Return New EnsinoSecundario.ImpressoesService().ImprimirMapaA01C(pkTurma, p, disciplinas, numeroProcesso, anoLectivo, Nothing, alfabetica, nomeAbreviado)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Shared by the S15/S16 term records. It builds FichaAluno options for a classic term,
        ''' sets the flags, and returns the finished record.
        ''' </summary>
        Private Shared Function Registo(pkMatricula As Integer, pkTurma As Integer, periodo As Integer, aulasPelosSumarios As Boolean, comAlineas As Boolean,
                                        comParametros As Boolean, soComAvaliacao As Boolean) As DataTable
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, periodo, False)
            ' These are set after NovasOpcoes, so these values are the ones Ficha reads.
            o.AulasPelosSumarios = aulasPelosSumarios : o.ComAlineas = comAlineas : o.ComParametros = comParametros
            ' Final grades only from the third term on: periodo 2 gives none, and 3 includes them.
            o.ComCF = periodo >= 3 : o.SoComAvaliacao = soComAvaliacao
            Return FichaAluno.Ficha(o)
        End Function

        ''' <summary>The evaluation record of a secondary pupil in a term (S15): one row per subject (see EB003), with final grades in the 3rd term.</summary>
        Public Function ImprimirMapa015(pkTurma As Integer, pkMatricula As Integer, periodo As Integer, aulasPelosSumarios As Boolean, comAlineas As Boolean, comParametros As Boolean) As DataTable
            ' Every subject is listed, whether it has a grade or not.
            Return Registo(pkMatricula, pkTurma, periodo, aulasPelosSumarios, comAlineas, comParametros, False)
        End Function

        ''' <summary>The evaluation record of a secondary pupil for the guardian (S16).</summary>
        Public Function ImprimirMapa016(pkMatricula As Integer, periodo As Integer, pkTurma As Integer, aulasPelosSumarios As Boolean, comParametros As Boolean, comAlineas As Boolean) As DataTable
            ' The parameter order differs from ImprimirMapa016's signature, but the values reach
            ' Registo in its own order, so comAlineas and comParametros do not swap.
            Return Registo(pkMatricula, pkTurma, periodo, aulasPelosSumarios, comAlineas, comParametros, False)
        End Function

        ''' <summary>The same record; without comAnulados only the subjects with a grade are listed.</summary>
        Public Function ImprimirMapa016Ex(pkMatricula As Integer, periodo As Integer, pkTurma As Integer, aulasPelosSumarios As Boolean, comAnulados As Boolean, comParametros As Boolean) As DataTable
            ' Sub-items are always off, and listing only graded subjects is the inverse of
            ' comAnulados.
            Return Registo(pkMatricula, pkTurma, periodo, aulasPelosSumarios, False, comParametros, Not comAnulados)
        End Function

    End Class

End Namespace

Namespace InovarServices.Semestres.Relatorios

    ''' <summary>The evaluation records of a secondary pupil (S15, S16) in schools organised in semesters: the record of the class's last evaluation moment.</summary>
    Friend Module RegistoMomento

        ''' <summary>
        ''' Semester counterpart of the term Registo: the class's last moment replaces the term
        ''' number.
        ''' </summary>
        Friend Function Registo(pkMatricula As Integer, pkTurma As Integer, aulasPelosSumarios As Boolean, comAlineas As Boolean, comParametros As Boolean, soComAvaliacao As Boolean) As DataTable
            Dim momento = MomentosAvaliacaoHelper.GetLastMomento(pkTurma)
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, momento, False)
            o.AulasPelosSumarios = aulasPelosSumarios : o.ComAlineas = comAlineas : o.ComParametros = comParametros : o.SoComAvaliacao = soComAvaliacao
            ' A missing moment, or one whose classic period is below 3, gives no final grades. A
            ' semester with PeriodoClassico 3 gets them.
            o.ComCF = momento IsNot Nothing AndAlso momento.PeriodoClassico >= 3
            Return FichaAluno.Ficha(o)
        End Function

    End Module

    Partial Public Class S15
        Public Function Imprimir(pkTurma As Integer, pkMatricula As Integer, aulasPelosSumarios As Boolean, comAlineas As Boolean, comParametros As Boolean) As DataTable
            ' All subjects, graded or not.
            Return RegistoMomento.Registo(pkMatricula, pkTurma, aulasPelosSumarios, comAlineas, comParametros, False)
        End Function
    End Class

    Partial Public Class S15ex
        ''' <summary>Without comAnulacoes only the subjects with a grade are listed.</summary>
        Public Function Imprimir(pkTurma As Integer, pkMatricula As Integer, aulasPelosSumarios As Boolean, comAnulacoes As Boolean, comParametros As Boolean) As DataTable
            ' As S16ex: sub-items off, and only graded subjects unless comAnulacoes.
            Return RegistoMomento.Registo(pkMatricula, pkTurma, aulasPelosSumarios, False, comParametros, Not comAnulacoes)
        End Function
    End Class

    Partial Public Class S16
        ''' <summary>The record for the guardian of the moment given, else of the class's last moment.</summary>
        Public Function Imprimir(pkMatricula As Integer, pkTurma As Integer, aulasPelosSumarios As Boolean, comParametros As Boolean, comAlineas As Boolean, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo) As DataTable
            ' Without a moment this goes through the last-moment path.
            If momento Is Nothing Then Return RegistoMomento.Registo(pkMatricula, pkTurma, aulasPelosSumarios, comAlineas, comParametros, False)
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, momento, False)
            ' Final grades follow the given moment's classic period, as in RegistoMomento.Registo.
            o.AulasPelosSumarios = aulasPelosSumarios : o.ComAlineas = comAlineas : o.ComParametros = comParametros : o.ComCF = momento.PeriodoClassico >= 3
            Return FichaAluno.Ficha(o)
        End Function
    End Class

    Partial Public Class S16ex
        Public Function Imprimir(pkMatricula As Integer, pkTurma As Integer, aulasPelosSumarios As Boolean, comAnulados As Boolean, comParametros As Boolean) As DataTable
            ' Sub-items off; only graded subjects unless comAnulados.
            Return RegistoMomento.Registo(pkMatricula, pkTurma, aulasPelosSumarios, False, comParametros, Not comAnulados)
        End Function
    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario

    Partial Public Class ImpressoesService

        ''' <summary>The evaluation record of a secondary pupil in a term (S15EX); without comAnulacoes only the subjects with a grade are listed.</summary>
        Public Function ImprimirMapa015Ex(pkTurma As Integer, pkMatricula As Integer, periodo As Integer, aulasPelosSumarios As Boolean, comAnulacoes As Boolean, comParametros As Boolean) As DataTable
            ' Same flags as ImprimirMapa015 except sub-items, which are always off, and
            ' soComAvaliacao, which is Not comAnulacoes.
            Return Registo(pkMatricula, pkTurma, periodo, aulasPelosSumarios, False, comParametros, Not comAnulacoes)
        End Function

    End Class

End Namespace
