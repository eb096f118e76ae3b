Imports InovarServices.DALDTOs
Imports MembershipRolesProfiles.RGPD

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>How the number of a student is printed.</summary>
    Partial Public Class PreImpressao_NumeroAluno
        Public Enum NumeroAluno
            NumeroProcesso = 0
            OrdemTurma = 1
        End Enum
    End Class

    ''' <summary>
    ''' The class lists (relações de turma): the students of a class with their identification,
    ''' age, social support, special needs, repetition and the subjects they take.
    ''' </summary>
    Friend Module ListaTurma

        ''' <summary>
        ''' The date at which ages are counted: 15 September of the school year for dia 15, else
        ''' that day of December (31 December by default).
        ''' </summary>
        Friend Function DataIdade(anoLetivo As Integer, dia As Integer) As Date
            ' dia 15 gives 15 September. Any other day from 1 to 31 gives that day of December,
            ' and anything outside that range gives 31 December. For example, dia 0 in 2023 gives
            ' 31 December 2023, and 15 December can never be requested.
            If dia = 15 Then Return New Date(anoLetivo, 9, 15)
            Return New Date(anoLetivo, 12, If(dia >= 1 AndAlso dia <= 31, dia, 31))
        End Function

        ''' <summary>
        ''' The age is the difference in years, minus one if the birthday has not yet come by that
        ''' date. Born 31-12-2010 with a date of 15-09-2020 gives 10, which drops to 9. A missing
        ''' birth date gives 0, and a birth date after the given date is clamped to 0.
        ''' </summary>
        Friend Function Idade(nascimento As Date?, data As Date) As Integer
            If Not nascimento.HasValue Then Return 0
            Dim n = data.Year - nascimento.Value.Year
            If data < nascimento.Value.AddYears(n) Then n -= 1
            Return Math.Max(0, n)
        End Function

        ''' <summary>The students of a class of the regular school (matricula, turma).</summary>
        Private Const ListaRegular As String =
                           "SELECT m.fk_aluno, m.pk_matricula, coalesce(m.numeroordemturma, 0) AS numeroturma, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, " &
                           "coalesce(an.designacao, '') AS ano, i.nascimento, coalesce(i.sexo, '') AS sexo, coalesce(m.fk_situacaodamatricula, 0) AS fk_situacao, coalesce(s.descricao, '') AS situacao, " &
                           "coalesce(m.escalaoase, 0) AS ase, coalesce(m.alunocomnee, false) AS nee, coalesce(e.nome, '') AS ee, coalesce(nullif(e.telemovel, ''), e.telefone, '') AS telefone, " &
                           "coalesce(m.observacoes, '') AS observacoes, t.anolectivo, " &
                           "EXISTS (SELECT 1 FROM matricula m2 JOIN turma t2 ON t2.pk_turma = m2.fk_turma WHERE m2.fk_aluno = m.fk_aluno AND t2.anolectivo < t.anolectivo " &
                           "AND coalesce(m2.fk_anonaturma, t2.fk_ano) = coalesce(m.fk_anonaturma, t.fk_ano)) AS repetente, " &
                           "NOT EXISTS (SELECT 1 FROM matricula m3 JOIN turma t3 ON t3.pk_turma = m3.fk_turma WHERE m3.fk_aluno = m.fk_aluno AND t3.anolectivo < t.anolectivo) AS primeira, " &
                           "EXISTS (SELECT 1 FROM linhamatricula lm JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular " &
                           "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                           "WHERE lm.fk_matricula = m.pk_matricula AND upper(d.nomereduzido) LIKE 'EMR%') AS emr, " &
                           "EXISTS (SELECT 1 FROM linhamatricula lm JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular " &
                           "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                           "WHERE lm.fk_matricula = m.pk_matricula AND upper(d.nomereduzido) LIKE 'PLNM%') AS plnm " &
                           "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                           "LEFT JOIN nomeanoescolar an ON an.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) LEFT JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaodamatricula " &
                           "LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao WHERE m.fk_turma = @t " &
                           "ORDER BY CASE WHEN @o = 2 THEN i.nome END, CASE WHEN @o = 1 OR @np THEN i.numeroprocesso ELSE m.numeroordemturma END, i.nome"

        ''' <summary>
        ''' The students of a class of the professional courses (profissional.matricula, profissional.turma): the
        ''' same columns; the year is the class's, and no subject choices (EMR, PLNM) nor notes are kept there.
        ''' </summary>
        Private Const ListaProfissional As String =
            "SELECT m.fk_aluno, m.pk_matricula, coalesce(m.numeroordemturma, 0) AS numeroturma, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, " &
            "coalesce(an.designacao, '') AS ano, i.nascimento, coalesce(i.sexo, '') AS sexo, coalesce(m.fk_situacaodamatricula, 0) AS fk_situacao, coalesce(s.descricao, '') AS situacao, " &
            "coalesce(m.escalaoase, 0) AS ase, coalesce(m.alunocomnee, false) AS nee, coalesce(e.nome, m.encarregadoeducacao, '') AS ee, coalesce(nullif(e.telemovel, ''), e.telefone, '') AS telefone, " &
            "'' AS observacoes, t.anolectivo, " &
            "EXISTS (SELECT 1 FROM profissional.matricula m2 JOIN profissional.turma t2 ON t2.pk_turma = m2.fk_turma WHERE m2.fk_aluno = m.fk_aluno AND t2.anolectivo < t.anolectivo " &
            "AND t2.fk_ano = t.fk_ano) AS repetente, " &
            "NOT EXISTS (SELECT 1 FROM profissional.matricula m3 JOIN profissional.turma t3 ON t3.pk_turma = m3.fk_turma WHERE m3.fk_aluno = m.fk_aluno AND t3.anolectivo < t.anolectivo) AS primeira, " &
            "false AS emr, false AS plnm " &
            "FROM profissional.matricula m JOIN profissional.turma t ON t.pk_turma = m.fk_turma LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
            "LEFT JOIN nomeanoescolar an ON an.pk_nomeanoescolar = t.fk_ano LEFT JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaodamatricula " &
            "LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao WHERE m.fk_turma = @t " &
            "ORDER BY CASE WHEN @o = 2 THEN i.nome END, CASE WHEN @o = 1 OR @np THEN i.numeroprocesso ELSE m.numeroordemturma END, i.nome"

        ''' <summary>
        ''' The students of a class: FK_Aluno, FK_Matricula, PK_Matricula, NumMatricula,
        ''' NMatricula, Numero, Processo, NumeroProcesso, Nome, NomeAluno, Ano, AnoLetivo,
        ''' DataNascimento, Idade, Sexo, Situacao, ASE, NEE, Repetente, PrimeiraMatricula,
        ''' EncarregadoEducacao, Telefone, EMR, PLNM, Observacoes; profissional reads a class of the professional courses.
        ''' </summary>
        Friend Function Lista(pkTurma As Integer, anoLetivo As Integer, numProcesso As Boolean, dia As Integer, nomeAbreviado As Boolean,
                              Optional ordem As SortBy = SortBy.AlunoPelaPauta, Optional incluiSaidos As Boolean = True, Optional profissional As Boolean = False) As DataTable
            ' The same parameters drive the ORDER BY in both queries. When CInt(ordem) is 2, rows
            ' sort by name first. Then they sort by process number when ordem is 1 or numProcesso
            ' is set, otherwise by class order number, with the name as the final tiebreak.
            Dim src = Db.Q(If(profissional, ListaProfissional, ListaRegular), "t", pkTurma, "o", CInt(ordem), "np", numProcesso)
            ' The schema is built by hand, so both queries produce identical tables. Several
            ' columns are aliases that carry the same value: FK_Matricula and PK_Matricula,
            ' NumMatricula, NMatricula and Numero, Processo and NumeroProcesso, and Nome and
            ' NomeAluno.
            Dim dt As New DataTable("ListaTurma")
            For Each c In {"FK_Aluno", "FK_Matricula", "PK_Matricula", "NumMatricula", "Numero", "Processo", "NumeroProcesso", "Idade", "ASE"}
                dt.Columns.Add(c, GetType(Integer))
            Next
            ' DataNascimento is held as formatted text, and NEE, EMR and PLNM hold "Sim" or an
            ' empty string rather than booleans.
            For Each c In {"NMatricula", "Nome", "NomeAluno", "Ano", "AnoLetivo", "DataNascimento", "Sexo", "Situacao", "NEE", "EncarregadoEducacao", "Telefone", "EMR", "PLNM", "Observacoes", "Escalao"}
                dt.Columns.Add(c, GetType(String))
            Next
            For Each c In {"Repetente", "PrimeiraMatricula", "Saiu"}
                dt.Columns.Add(c, GetType(Boolean))
            Next
            For Each a As DataRow In src.Rows
                ' A student counts as having left only when the situation is Transferido or
                ' Anulado. Such rows are skipped only when incluiSaidos is False; otherwise Saiu
                ' lets callers filter or relabel them afterwards.
                Dim saiu = Db.I(a, "fk_situacao") = SituacaoMatricula.Transferido OrElse Db.I(a, "fk_situacao") = SituacaoMatricula.Anulado
                If saiu AndAlso Not incluiSaidos Then Continue For
                Dim r = dt.NewRow()
                ' The printed number follows numProcesso alone, independently of the sort order
                ' asked for.
                Dim numero = If(numProcesso, Db.I(a, "processo"), Db.I(a, "numeroturma"))
                r("FK_Aluno") = Db.I(a, "fk_aluno") : r("FK_Matricula") = Db.I(a, "pk_matricula") : r("PK_Matricula") = Db.I(a, "pk_matricula")
                r("NumMatricula") = numero : r("NMatricula") = CStr(numero) : r("Numero") = numero
                r("Processo") = Db.I(a, "processo") : r("NumeroProcesso") = Db.I(a, "processo")
                Dim nome = PautaTurma.NomeAluno(Db.Str(a, "nome"), If(nomeAbreviado, FormatoNomeAluno.Abreviado, FormatoNomeAluno.Completo))
                r("Nome") = nome : r("NomeAluno") = nome
                ' AnoLetivo receives the school-year designation, the same text as Ano, and not
                ' the numeric anolectivo of the class.
                r("Ano") = Db.Str(a, "ano") : r("AnoLetivo") = Db.Str(a, "ano")
                Dim nasc = Db.DN(a, "nascimento")
                r("DataNascimento") = If(nasc.HasValue, nasc.Value.ToString("dd-MM-yyyy"), "")
                ' A positive anoLetivo overrides the class's own year. With anoLetivo 0, a class
                ' of 2023 and dia 15, ages are counted at 15 September 2023.
                r("Idade") = Idade(nasc, DataIdade(If(anoLetivo > 0, anoLetivo, Db.I(a, "anolectivo")), dia))
                r("Sexo") = Db.Str(a, "sexo") : r("Situacao") = Db.Str(a, "situacao")
                ' Escalao turns the ASE level into a letter with Chr(64 + level), so 1 gives "A"
                ' and 2 gives "B". A level of 0 leaves it empty.
                r("ASE") = Db.I(a, "ase") : r("Escalao") = If(Db.I(a, "ase") > 0, Chr(64 + Db.I(a, "ase")), "")
                r("NEE") = If(Db.B(a, "nee"), "Sim", "")
                r("EncarregadoEducacao") = Db.Str(a, "ee") : r("Telefone") = Db.Str(a, "telefone")
                r("EMR") = If(Db.B(a, "emr"), "Sim", "") : r("PLNM") = If(Db.B(a, "plnm"), "Sim", "")
                r("Observacoes") = Db.Str(a, "observacoes")
                ' Repetente means an enrolment in an earlier year at the same year of schooling.
                ' PrimeiraMatricula means there is no earlier-year enrolment at all.
                r("Repetente") = Db.B(a, "repetente") : r("PrimeiraMatricula") = Db.B(a, "primeira") : r("Saiu") = saiu
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

    End Module

    ''' <summary>Pre-school class list (EB004): the children with their age.</summary>
    Partial Public Class EB004
        Public Function Listar(pkTurma As Integer, anoLetivo As Integer, numPautaTurmaProcesso As Boolean, dia As Integer) As DataTable
            ' The full name is used and the defaults apply: order by pauta, with students who left
            ' included.
            Return ListaTurma.Lista(pkTurma, anoLetivo, numPautaTurmaProcesso, dia, False)
        End Function
    End Class

    ''' <summary>1st-cycle class list (EB009).</summary>
    Partial Public Class EB009

        ''' <summary>
        ''' The class list: onlyWithNewData keeps the students in their first enrolment at the
        ''' school; identificarAbandonos marks annulled enrolments "Abandono"; without
        ''' ignorarDataTransferencia the students transferred out are left out.
        ''' </summary>
        Public Function Listar(pkTurma As Integer, anoLetivo As Integer, numPautaTurmaProcesso As Boolean, dia As Integer, nomeAbreviado As Boolean,
                               Optional onlyWithNewData As Boolean = False, Optional identificarAbandonos As Boolean = False, Optional ignorarDataTransferencia As Boolean = False) As DataTable
            ' Lista keeps students who left (incluiSaidos defaults to True), so the loop below can
            ' decide whether to drop or relabel them.
            Dim dt = ListaTurma.Lista(pkTurma, anoLetivo, numPautaTurmaProcesso, dia, nomeAbreviado)
            For Each r In dt.Rows.Cast(Of DataRow)().ToList()
                If onlyWithNewData AndAlso Not CBool(r("PrimeiraMatricula")) Then dt.Rows.Remove(r) : Continue For
                ' Students who left are removed unless ignorarDataTransferencia or
                ' identificarAbandonos is set. With identificarAbandonos, every row with Saiu is
                ' relabelled "Abandono", and that includes transfers.
                If CBool(r("Saiu")) AndAlso Not ignorarDataTransferencia AndAlso Not identificarAbandonos Then dt.Rows.Remove(r) : Continue For
                If identificarAbandonos AndAlso CBool(r("Saiu")) Then r("Situacao") = "Abandono"
            Next
            Return dt
        End Function

    End Class

    ''' <summary>Class list with the students' data (EB009b).</summary>
    Partial Public Class EB009B
        Public Function Listar(pkTurma As Integer, anoLetivo As Integer, numPautaTurmaProcesso As Boolean, dia As Integer, nomeAbreviado As Boolean, apenasActivos As Boolean) As DataTable
            ' apenasActivos is inverted into incluiSaidos, so True leaves out transferred and
            ' annulled enrolments.
            Return ListaTurma.Lista(pkTurma, anoLetivo, numPautaTurmaProcesso, dia, nomeAbreviado, SortBy.AlunoPelaPauta, Not apenasActivos)
        End Function
    End Class

    ''' <summary>Class list by process number (EB009c).</summary>
    Partial Public Class EB009c
        Public Function Listar(pkTurma As Integer, anoLetivo As Integer, numPautaTurmaProcesso As Boolean, dia As Integer, nomeAbreviado As Boolean, apenasActivos As Boolean) As DataTable
            ' PauteInt only sets the sort. The number column is still chosen by
            ' numPautaTurmaProcesso.
            Return ListaTurma.Lista(pkTurma, anoLetivo, numPautaTurmaProcesso, dia, nomeAbreviado, SortBy.PauteInt, Not apenasActivos)
        End Function
    End Class

    ''' <summary>Class list for the renewal of enrolments (EB058e): with EMR and PLNM when asked.</summary>
    Partial Public Class EB009E
        Public Function Listar(pkTurma As Integer, AnoLetivo As Integer, NumPautasTurma As Boolean, DiaCalculoIdade As Integer, NomeAbreviado As Boolean,
                               pautaMode As Boolean, comEMR As Boolean, comPLNM As Boolean) As DataTable
            ' pautaMode leaves out the students who left. EMR and PLNM are always filled by Lista
            ' and are removed here when not wanted.
            Dim dt = ListaTurma.Lista(pkTurma, AnoLetivo, NumPautasTurma, DiaCalculoIdade, NomeAbreviado, SortBy.AlunoPelaPauta, Not pautaMode)
            If Not comEMR Then dt.Columns.Remove("EMR")
            If Not comPLNM Then dt.Columns.Remove("PLNM")
            Return dt
        End Function
    End Class

    ''' <summary>Class list with the ages (EB058, EB058F).</summary>
    Partial Public Class EB058
        ''' <summary>
        ''' The list; profissional reads a class of the professional courses (EB058F passes True for those, False for
        ''' the regular classes); comSaidos keeps the students who left (transferred or annulled).
        ''' </summary>
        Public Function Listar(pkTurma As Integer, anoLetivo As Integer, numPautaTurmaProcesso As Boolean, dia As Integer, nomeAbreviado As Boolean,
                               Optional profissional As Boolean = False, Optional comSaidos As Boolean = True) As DataTable
            ' The arguments are in a different order from Lista's: comSaidos maps to incluiSaidos,
            ' and profissional comes last.
            Return ListaTurma.Lista(pkTurma, anoLetivo, numPautaTurmaProcesso, dia, nomeAbreviado, SortBy.AlunoPelaPauta, comSaidos, profissional)
        End Function
    End Class

    ''' <summary>Class list with social support (ASE) and special needs (NEE) (EB058b).</summary>
    Partial Public Class EB058B
        Public Function Listar(pkTurma As Integer, anoLetivo As Integer, numPautaTurmaProcesso As Boolean, dia As Integer, nomeAbreviado As Boolean) As DataTable
            Return ListaTurma.Lista(pkTurma, anoLetivo, numPautaTurmaProcesso, dia, nomeAbreviado)
        End Function
    End Class

    ''' <summary>Class list without the repeating students (EB058c).</summary>
    Partial Public Class EB058C
        Public Function Listar(pkTurma As Integer, anoLetivo As Integer, numPautaTurmaProcesso As Boolean, dia As Integer, nomeAbreviado As Boolean) As DataTable
            Dim dt = ListaTurma.Lista(pkTurma, anoLetivo, numPautaTurmaProcesso, dia, nomeAbreviado)
            ' Repeating students are found through the Repetente flag and removed. The rows are
            ' snapshotted first, so removal does not disturb the enumeration.
            For Each r In dt.Rows.Cast(Of DataRow)().Where(Function(x) CBool(x("Repetente"))).ToList()
                dt.Rows.Remove(r)
            Next
            Return dt
        End Function
    End Class

    ''' <summary>Class lists for the renewal of enrolments of several classes (EB058d), rendered to a document.</summary>
    Partial Public Class EB058D

        Partial Public Class Input
            Public Property Id As String = ""
            Public Property ContentType As InovarMais.Core.Shared.DownloadContentType
            Public Property TurmasId As IEnumerable(Of Integer)
            Public Property ShortName As Boolean
            Public Property OrderBy As SortBy
            Public Property DiaCalculoIdade As Integer
        End Class

        ''' <summary>One section per class (year and class, then the students), logged as a consultation of the students' data.</summary>
        Public Function Print(input As Input, ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade) As Byte()
            ' Id becomes the report's name and vista becomes its title.
            Dim rpt = RelatorioTelerik.Novo(input.Id, vista)
            Dim todos As DataTable = Nothing
            Dim alunos As New List(Of Integer)
            For Each pkTurma In If(input.TurmasId, New List(Of Integer))
                ' The year comes from the class itself. If no row is found it is 0, and Lista then
                ' falls back to the row's own anolectivo.
                Dim ano = Db.Int("SELECT coalesce(anolectivo, 0) FROM turma WHERE pk_turma = @t", "t", pkTurma)
                ' Process numbers are printed exactly when OrderBy is PauteInt. OrderBy also
                ' drives the sort, and students who left are excluded.
                Dim dt = ListaTurma.Lista(pkTurma, ano, input.OrderBy = SortBy.PauteInt, input.DiaCalculoIdade, input.ShortName, input.OrderBy, False)
                dt.Columns.Add("Turma", GetType(String))
                Dim nomeTurma = New TurmaService().DaNomeTurmaComAno(pkTurma, True)
                For Each r As DataRow In dt.Rows
                    r("Turma") = nomeTurma
                    ' Every listed student's id is collected for the log, and duplicates across
                    ' classes are removed in Regista.
                    alunos.Add(CInt(r("FK_Aluno")))
                Next
                ' The schema is cloned from the first class only. Every later table has the same
                ' columns, because Lista builds them all the same way and Turma is added to each.
                If todos Is Nothing Then todos = dt.Clone()
                For Each r As DataRow In dt.Rows
                    todos.ImportRow(r)
                Next
            Next
            If todos IsNot Nothing Then
                ' Internal and unrequested columns are dropped before rendering. Contains guards
                ' the removal of any column that is not present.
                For Each c In {"FK_Matricula", "PK_Matricula", "NMatricula", "Processo", "NomeAluno", "AnoLetivo", "ASE", "Escalao", "NEE", "EMR", "PLNM", "Repetente", "PrimeiraMatricula", "Saiu", "Observacoes", "FK_Aluno"}
                    If todos.Columns.Contains(c) Then todos.Columns.Remove(c)
                Next
                rpt.DataSource = todos
            End If
            ' The log records a consultation of "Data de nascimento" for every student shown.
            RelatorioTelerik.Regista(ip, modulo, vista, entUtilizador, alunos, {"Data de nascimento"})
            Return RelatorioTelerik.Exporta(rpt, input.ContentType)
        End Function

    End Class

    ''' <summary>Class list with the subjects each student takes (EB030, EB030a).</summary>
    Partial Public Class EB030

        ''' <summary>The list with DiscN ("X" when the student takes subject N of the list) and NomeDiscN; ASE and the age/process columns only when asked.</summary>
        Public Function Listar(pkTurma As Integer, disciplinas As IEnumerable, anoLetivo As Integer, numPautaTurmaProcesso As Boolean, ordenarAlfabeticamente As Boolean,
                               dia As Integer, comAse As Boolean, mostraProcesso As Boolean, mostraIdade As Boolean) As DataTable
            ' Full names are always used, the order is alphabetical or by pauta, and students who
            ' left are excluded.
            Dim dt = ListaTurma.Lista(pkTurma, anoLetivo, numPautaTurmaProcesso, dia, False, If(ordenarAlfabeticamente, SortBy.AlunoPorOrdemAlfabetica, SortBy.AlunoPelaPauta), False)
            Dim discs = PautaTurma.Disciplinas(disciplinas)
            ' Each enrolment line of the class's offer is turned into a key with PautaTurma.Chave.
            ' The same function builds the key that is looked up below, so both sides must keep
            ' using it.
            Dim inscritos = Db.Q("SELECT lm.fk_matricula, mc.fk_disciplina FROM linhamatricula lm JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno " &
                                 "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                                 "WHERE oc.fk_turma = @t", "t", pkTurma).Rows.Cast(Of DataRow)().Select(Function(x) PautaTurma.Chave(Db.I(x, "fk_matricula"), Db.I(x, "fk_disciplina"))).ToList()
            ' Two columns are added for each subject, numbered from 1 in the order of discs. For
            ' example, the third subject fills Disc3 and NomeDisc3.
            For n = 1 To discs.Count
                dt.Columns.Add("Disc" & n, GetType(String)) : dt.Columns.Add("NomeDisc" & n, GetType(String))
            Next
            For Each r As DataRow In dt.Rows
                For n = 1 To discs.Count
                    r("NomeDisc" & n) = discs(n - 1).Nome
                    ' Rows are matched on PK_Matricula against the subject's Id.
                    r("Disc" & n) = If(inscritos.Contains(PautaTurma.Chave(CInt(r("PK_Matricula")), discs(n - 1).Id)), "X", "")
                Next
            Next
            ' In a single-line If, both statements after Then are conditional, so ASE and Escalao
            ' are removed together.
            If Not comAse Then dt.Columns.Remove("ASE") : dt.Columns.Remove("Escalao")
            If Not mostraIdade Then dt.Columns.Remove("Idade") : dt.Columns.Remove("DataNascimento")
            ' Only NumeroProcesso is removed; Processo and NumMatricula stay in the table.
            If Not mostraProcesso Then dt.Columns.Remove("NumeroProcesso")
            Return dt
        End Function

    End Class

    ''' <summary>Building, logging and exporting the documents that the print services render themselves.</summary>
    Friend Module RelatorioTelerik

        Friend Function Novo(nome As String, titulo As String) As Telerik.Reporting.Report
            Dim r As New Telerik.Reporting.Report()
            ' A Nothing name becomes an empty string. The title text box is added only when titulo
            ' is not empty.
            r.Name = If(nome, "") : r.DocumentName = If(nome, "")
            If Not String.IsNullOrEmpty(titulo) Then r.Items.Add(New Telerik.Reporting.TextBox() With {.Name = "Titulo", .Value = titulo})
            Return r
        End Function

        Friend Sub Campo(r As Telerik.Reporting.Report, nome As String, valor As Object)
            ' The text reads "name: value", and a Nothing value becomes an empty string through
            ' Convert.ToString.
            r.Items.Add(New Telerik.Reporting.TextBox() With {.Name = nome, .Value = nome & ": " & Convert.ToString(valor)})
        End Sub

        Friend Sub Tabela(r As Telerik.Reporting.Report, nome As String, dados As Object)
            ' The first table becomes the report's own data source. Every later call adds a
            ' separate Table item instead of replacing it.
            If r.DataSource Is Nothing Then
                r.DataSource = dados
            Else
                r.Items.Add(New Telerik.Reporting.Table() With {.Name = nome, .DataSource = dados})
            End If
        End Sub

        Friend Function Exporta(r As Telerik.Reporting.Report, formato As InovarMais.Core.Shared.DownloadContentType) As Byte()
            ' Any content type other than Word or Excel is rendered as PDF.
            Dim f = "PDF"
            Select Case formato
                Case InovarMais.Core.Shared.DownloadContentType.Word : f = "DOCX"
                Case InovarMais.Core.Shared.DownloadContentType.Excel : f = "XLSX"
            End Select
            Return New Telerik.Reporting.Processing.ReportProcessor().RenderReport(f, r, Nothing).DocumentBytes
        End Function

        ''' <summary>Logs the consultation of the students' data (RGPD) by the user.</summary>
        Friend Sub Regista(ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade, idsAlunos As IEnumerable(Of Integer), detalhes As IEnumerable(Of String))
            ' Ids of zero or below are dropped and duplicates are removed. If nothing remains, no
            ' log entry is written.
            Dim ids = idsAlunos.Where(Function(x) x > 0).Distinct().ToList()
            If ids.Count = 0 Then Return
            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(ip, modulo, vista, entUtilizador, RGPD_Helper.GetEntidadeFromAlunos(ids), detalhes.ToList()))
        End Sub

    End Module

End Namespace
