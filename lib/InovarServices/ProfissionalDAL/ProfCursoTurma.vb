Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    Partial Public Class EscolaService

        ''' <summary>
        ''' The text of a report button: the certified name of the report in that menu (table
        ''' botaoimpressao, key "menu.button"), or the text given when it has none.
        ''' </summary>
        Public Function DevolveNomeRelatorioComCertificado(nomeMenu As String, nomeBotao As String, textoBotao As String) As String
            ' The certified name is first looked up under the full key, menu and button joined by
            ' a dot, with a null name taken as empty. For example, menu "Alunos" and button
            ' "btnPauta" are looked up as "Alunos.btnPauta".
            Dim cert = PStr("SELECT certificacao FROM botaoimpressao WHERE nomecompleto = @n", "n", If(nomeMenu, "") & "." & If(nomeBotao, ""))
            ' When the full key gives an empty result, the button name alone is tried as the key,
            ' so a row stored without its menu part still matches.
            If cert = "" Then cert = PStr("SELECT certificacao FROM botaoimpressao WHERE nomecompleto = @n", "n", If(nomeBotao, ""))
            ' The caller's text is used only when both lookups come back empty; any certificacao
            ' found wins over textoBotao.
            Return If(cert = "", textoBotao, cert)
        End Function

        ''' <summary>
        ''' The read and save methods below share this key, so both address the same
        ''' configuracaotextos row of a school.
        ''' </summary>
        Private Const ChaveTextoCertidao As String = "TextoInicialCertidaoHabilitacoes"

        ''' <summary>The opening text of the qualifications certificate that the school keeps.</summary>
        Public Function GetTextoInicialCertidaoHabilitacoes(idEscola As Integer) As String
            ' The row read here is the one written by SaveTextoInicialCertidaoHabilitacoes for the
            ' same school and key.
            Return PStr("SELECT texto FROM configuracaotextos WHERE fk_escola = @e AND chave = @c", "e", idEscola, "c", ChaveTextoCertidao)
        End Function

        Public Sub SaveTextoInicialCertidaoHabilitacoes(idEscola As Integer, texto As String)
            ' The upsert relies on a uniqueness rule over (fk_escola, chave): saving twice for one
            ' school overwrites the text and adds no second row. A null text is stored as an empty
            ' string.
            PX("INSERT INTO configuracaotextos (fk_escola, chave, texto) VALUES (@e, @c, @t) ON CONFLICT (fk_escola, chave) DO UPDATE SET texto = EXCLUDED.texto",
               "e", idEscola, "c", ChaveTextoCertidao, "t", If(texto, ""))
        End Sub

    End Class

    ''' <summary>Courses, their subjects and curricula.</summary>
    Partial Public Class CursoService

        Public Function DaNomeCursoPelaTurma(idTurma As Integer) As String
            ' The inner join to curso means a class with no course finds no row.
            Return PStr("SELECT c.designacao FROM turma t JOIN curso c ON c.pk_curso = t.fk_curso WHERE t.pk_turma = @t", "t", idTurma)
        End Function

        Public Shared Function DaIDCursoPelaTurma(idTurma As Integer) As Integer
            ' Shared, so DaPortariaCursoPelaTurma and others can call it without an instance; it
            ' reads the course key stored on the class.
            Return PInt("SELECT fk_curso FROM turma WHERE pk_turma = @t", "t", idTurma)
        End Function

        ''' <summary>The ordinance (portaria) of the course of a class, or of the course given when there is no class.</summary>
        Public Function DaPortariaCursoPelaTurma(idTurma As Integer, idCurso As Integer) As String
            ' A positive class id overrides the idCurso argument. With idTurma 0 or less, the
            ' course given is used as it stands.
            If idTurma > 0 Then idCurso = DaIDCursoPelaTurma(idTurma)
            Return PStr("SELECT portaria FROM curso WHERE pk_curso = @c", "c", idCurso)
        End Function

        Public Function DaIDOfertaCurricularPelaTurmaDisciplina(idTurma As Integer, idDisciplina As Integer) As Integer
            ' The subject is reached by walking offer, then distribution, then curriculum matrix.
            ' When a class has several offers of the same subject, the ORDER BY with LIMIT 1
            ' returns the lowest offer key.
            Return PInt("SELECT oc.pk_ofertacurricular FROM ofertacurricular oc JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                        "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d ORDER BY oc.pk_ofertacurricular LIMIT 1",
                        "t", idTurma, "d", idDisciplina)
        End Function

        Public Function DaIDComponenteFormacaoPelaOfertaCurricular(idOfertaCurricular As Integer) As Integer
            ' This follows the same join path as the method above in the other direction: from one
            ' offer to the training component on its matrix row.
            Return PInt("SELECT mc.fk_componenteformacao FROM ofertacurricular oc JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                        "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular WHERE oc.pk_ofertacurricular = @o", "o", idOfertaCurricular)
        End Function

        Public Function DaIDComponenteFormacaoPelaOfertaTurno(idOfertaTurno As Integer) As Integer
            ' Two steps: the shift's curricular offer is read first, then passed to
            ' DaIDComponenteFormacaoPelaOfertaCurricular.
            Return DaIDComponenteFormacaoPelaOfertaCurricular(PInt("SELECT fk_ofertacurricular FROM ofertaturno WHERE pk_ofertaturno = @o", "o", idOfertaTurno))
        End Function

        Public Function DaIDComponenteFormacaoPelaMatrizCurricular(idMatriz As Integer) As Integer
            ' A direct read of the matrix row, with no offer involved.
            Return PInt("SELECT fk_componenteformacao FROM matrizcurricular WHERE pk_matrizcurricular = @m", "m", idMatriz)
        End Function

        ''' <summary>True when the subject offer of the shift is split in more than one shift.</summary>
        Public Function VerificaDisciplinaTemTurno(idOfertaTurno As Integer) As Boolean
            ' The count covers every shift row of this shift's curricular offer, the given shift
            ' included. One shift gives 1 and so False; two shifts give True.
            Return PInt("SELECT count(*) FROM ofertaturno WHERE fk_ofertacurricular = (SELECT fk_ofertacurricular FROM ofertaturno WHERE pk_ofertaturno = @o)", "o", idOfertaTurno) > 1
        End Function

        ''' <summary>The subject with the school's internal code given; 0 when none.</summary>
        Public Function GetPKDisciplinaPeloCodigoInterno(codigo As String) As Integer
            ' A null code is searched as an empty string, and duplicate codes resolve to the
            ' lowest subject key. DaCargaHorariaDisciplinaFCT calls this with "2".
            Return PInt("SELECT pk_disciplina FROM disciplina WHERE codigointerno = @c ORDER BY pk_disciplina LIMIT 1", "c", If(codigo, ""))
        End Function

        ''' <summary>
        ''' The subjects of the school's classes in a school year; with tipos of absence given, only the
        ''' subjects with absences of those types.
        ''' </summary>
        Public Function DaListaDisciplinasAnoLectivo_Com_Sem_FiltroFaltas(anoLectivo As Integer, idEscola As Integer, tiposFalta As List(Of Integer)) As List(Of DTODisciplinasTurma)
            ' The shared offer query is wrapped as a derived table so that its fk_turma and
            ' pk_ofertacurricular columns can be joined and filtered. Classes with no school
            ' (fk_escola null) count for every school. DISTINCT turns a subject offered in several
            ' classes into one row, as long as its name, sigla and component agree.
            Dim sqlText = "SELECT DISTINCT x.pk_disciplina, x.nomeextenso, x.sigla, x.fk_componenteformacao FROM (" & SqlDisciplinasOferta & ") x JOIN turma t ON t.pk_turma = x.fk_turma " &
                          "WHERE t.anolectivo = @a AND (t.fk_escola = @e OR t.fk_escola IS NULL) "
            ' The absence filter is added only for a non-empty list, so a null or empty list
            ' returns every subject.
            If tiposFalta IsNot Nothing AndAlso tiposFalta.Count > 0 Then
                ' A subject is kept when any enrolment line, in any shift of its offer, has an
                ' absence with a time entry whose type is in the list; ANY(@f) tests membership in
                ' the bound array.
                sqlText &= "AND EXISTS (SELECT 1 FROM ofertaturno ot JOIN linhamatricula lm ON lm.fk_ofertaturno = ot.pk_ofertaturno " &
                           "JOIN linhamatriculafalta f ON f.fk_linhamatricula = lm.pk_linhamatricula JOIN tempotipofalta tf ON tf.fk_linhamatriculafalta = f.pk_linhamatriculafalta " &
                           "WHERE ot.fk_ofertacurricular = x.pk_ofertacurricular AND tf.fk_tipofalta = ANY(@f)) "
            End If
            sqlText &= "ORDER BY x.nomeextenso"
            ' @f is bound on every call, even when the SQL text leaves it unused, so PArr receives
            ' the list also when it is Nothing.
            Return PQ(sqlText, "a", anoLectivo, "e", idEscola, "f", PArr(tiposFalta)).Rows.Cast(Of DataRow)().Select(Function(r) New DTODisciplinasTurma With {
                .Pk_Disciplina = RI(r, "pk_disciplina"), .NomeExtenso = RS(r, "nomeextenso"), .NomeAbreviado = RS(r, "sigla"),
                .ID_ComponenteFormacao = RI(r, "fk_componenteformacao")}).ToList()
        End Function

        ''' <summary>The course offers with a class in the school year: the classes of each curricular year.</summary>
        Public Function PreencheCursosDisponiveis(anoLectivo As Integer, idEscola As Integer, tipo As Integer, anoCurricular123 As Boolean) As List(Of DTOCursosOferecidos)
            ' Columns are mapped by name, and ShowEnum becomes NomeCursoInicioFim. PK_Curso and
            ' AnoInicioFim from the table are not carried into the DTO.
            Return PreencheCursosDisponiveisDataTable(anoLectivo, idEscola, tipo, anoCurricular123).Rows.Cast(Of DataRow)().Select(Function(r) New DTOCursosOferecidos With {
                .PK_Turma1 = RI(r, "PK_Turma1"), .PK_Turma2 = RI(r, "PK_Turma2"), .PK_Turma3 = RI(r, "PK_Turma3"),
                .Ano1Texto = RS(r, "Ano1Texto"), .Ano2Texto = RS(r, "Ano2Texto"), .Ano3Texto = RS(r, "Ano3Texto"),
                .NomeCurso = RS(r, "NomeCurso"), .NomeCursoInicioFim = RS(r, "ShowEnum")}).ToList()
        End Function

        ''' <summary>
        ''' As PreencheCursosDisponiveis, as a table (PK_Curso, NomeCurso, AnoInicioFim, PK_Turma1..3,
        ''' Ano1Texto..3, ShowEnum). With tipo 1 only the offers still running in the year are given.
        ''' </summary>
        Public Function PreencheCursosDisponiveisDataTable(anoLectivo As Integer, idEscola As Integer, tipo As Integer, anoCurricular123 As Boolean) As DataTable
            ' The column order here must match the order of the values passed to dt.Rows.Add
            ' further down.
            Dim dt = NovaTabela("Cursos", "PK_Curso:Int32", "NomeCurso", "AnoInicioFim", "PK_Turma1:Int32", "PK_Turma2:Int32", "PK_Turma3:Int32", "Ano1Texto", "Ano2Texto", "Ano3Texto", "ShowEnum")
            ' One row for each distinct course and offer number among the school's classes of the
            ' year, sorted by course name (ORDER BY 3). A class with no course gets an empty name
            ' through coalesce.
            Dim ofertas = PQ("SELECT DISTINCT t.fk_curso, t.numeroofertacurso, coalesce(c.designacao, '') AS curso FROM turma t LEFT JOIN curso c ON c.pk_curso = t.fk_curso " &
                             "WHERE t.anolectivo = @a AND (t.fk_escola = @e OR t.fk_escola IS NULL) ORDER BY 3", "a", anoLectivo, "e", idEscola)
            ' One TurmaService instance serves every offer in the loop.
            Dim ts As New TurmaService
            For Each o As DataRow In ofertas.Rows
                ' This reads all classes of that course offer in every school year, oldest first,
                ' with no school filter. Passing Nothing for a database null makes IS NOT DISTINCT
                ' FROM match other classes that also lack a course or offer number.
                Dim turmas = PQ("SELECT t.pk_turma, t.anolectivo, coalesce(a.ordem, 0) AS ordem FROM turma t LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano " &
                                "WHERE t.fk_curso IS NOT DISTINCT FROM @c AND t.numeroofertacurso IS NOT DISTINCT FROM @n ORDER BY t.anolectivo",
                                "c", If(IsDBNull(o("fk_curso")), Nothing, o("fk_curso")), "n", If(IsDBNull(o("numeroofertacurso")), Nothing, o("numeroofertacurso")))
                ' Slots 0 to 2 hold the class key and school-year text for curricular years 1 to
                ' 3. Keys start at 0, and texts are set to "" so the comparisons further down work
                ' on empty slots.
                Dim pk(2) As Integer, txt(2) As String
                For k = 0 To 2 : txt(k) = "" : Next
                Dim primeira = 0
                For Each t As DataRow In turmas.Rows
                    Dim ord = RI(t, "ordem")
                    ' A class whose curricular order is 1 to 3 goes to that slot; any other order
                    ' (0 when it has no anocurricular) takes the first slot whose key is still 0.
                    ' For example, orders 1, 0, 3 fill slots 0, 1, 2. When no slot is free,
                    ' IndexOf gives -1.
                    Dim idx = If(ord >= 1 AndAlso ord <= 3, ord - 1, Array.IndexOf(pk, 0))
                    ' An occupied slot keeps the class placed first, which is the earliest by
                    ' school year because of the ORDER BY. Later classes for the same slot are
                    ' skipped.
                    If idx < 0 OrElse pk(idx) <> 0 Then Continue For
                    pk(idx) = RI(t, "pk_turma")
                    txt(idx) = TextoAnoLectivo(RI(t, "anolectivo"))
                    ' primeira is the first class placed, the oldest one, and it is the class used
                    ' to work out the start and end years.
                    If primeira = 0 Then primeira = pk(idx)
                Next
                ' An offer where no class was placed gives no row.
                If primeira = 0 Then Continue For
                Dim inicioFim = ts.DaAnoInicioFimCurso(primeira)
                ' With tipo 1, an offer is left out when its third-year slot is filled, that
                ' class's school year differs from the one asked for, and its key is lower than
                ' the first-year class's key. Any other tipo keeps every offer.
                If tipo = 1 AndAlso txt(2) <> "" AndAlso txt(2) <> TextoAnoLectivo(anoLectivo) AndAlso pk(2) < pk(0) Then Continue For
                ' ShowEnum joins the course name and the start/end years, for example "TGPSI
                ' (2021/2024)".
                dt.Rows.Add(RI(o, "fk_curso"), RS(o, "curso"), inicioFim, pk(0), pk(1), pk(2), txt(0), txt(1), txt(2), RS(o, "curso") & " (" & inicioFim & ")")
            Next
            Return dt
        End Function

        ''' <summary>"2023/2024" for the school year that starts in 2023.</summary>
        Friend Shared Function TextoAnoLectivo(ano As Integer) As String
            ' Zero or negative years give "", the same text as an empty slot in
            ' PreencheCursosDisponiveisDataTable.
            If ano <= 0 Then Return ""
            ' For example, 2023 gives "2023/2024".
            Return ano & "/" & (ano + 1)
        End Function

        ''' <summary>The subjects of the course of up to three classes (one per curricular year), with their hours in each year.</summary>
        Public Function PreencheDisciplinasCursoDisponivel(idTurma1 As Integer, idTurma2 As Integer, idTurma3 As Integer) As List(Of DTODisciplinasCurso)
            ' A class id of 0 is skipped by DisciplinasDosAnos, so fewer than three classes may be
            ' passed.
            Return DisciplinasDosAnos(idTurma1, idTurma2, idTurma3, False)
        End Function

        ''' <summary>As PreencheDisciplinasCursoDisponivel; with soFCT only the work placement (FCT, internal code "2") subject.</summary>
        Public Function DaCargaHorariaDisciplinaFCT(Ano1 As Integer, Ano2 As Integer, Ano3 As Integer, soFCT As Boolean) As List(Of DTODisciplinasCurso)
            ' Ano1 to Ano3 are passed on as class ids, in curricular-year order.
            Dim l = DisciplinasDosAnos(Ano1, Ano2, Ano3, False)
            If soFCT Then
                ' When no subject has code "2", the lookup gives 0 (per its summary), and the
                ' filter then keeps only entries whose Fk_Disciplina equals 0.
                Dim fct = GetPKDisciplinaPeloCodigoInterno("2")
                l = l.Where(Function(d) d.Fk_Disciplina = fct).ToList()
            End If
            Return l
        End Function

        Private Function DisciplinasDosAnos(t1 As Integer, t2 As Integer, t3 As Integer, dummy As Boolean) As List(Of DTODisciplinasCurso)
            ' Entries are keyed by subject id, so a subject offered in several years becomes one
            ' entry that adds up their hours.
            Dim res As New Dictionary(Of Integer, DTODisciplinasCurso)
            Dim turmas = {t1, t2, t3}
            For k = 0 To 2
                ' A class id of 0 is skipped, leaving that year's hours at 0 for every subject.
                If turmas(k) = 0 Then Continue For
                ' The appended text starts with WHERE, so the shared SqlDisciplinasOferta must end
                ' at a point where a WHERE clause can follow.
                For Each r As DataRow In PQ(SqlDisciplinasOferta & "WHERE oc.fk_turma = @t ORDER BY mc.ordem, d.nomeextenso", "t", turmas(k)).Rows
                    Dim idD = RI(r, "pk_disciplina")
                    Dim dto As DTODisciplinasCurso = Nothing
                    If Not res.TryGetValue(idD, dto) Then
                        ' The matrix key and name come from the first class, in year order, where
                        ' the subject appears; later years do not change them.
                        dto = New DTODisciplinasCurso With {.Fk_Disciplina = idD, .IDDisciplina = idD, .IDMatrizCurricular = RI(r, "pk_matrizcurricular"), .NomeExtenso = RS(r, "nomeextenso")}
                        res(idD) = dto
                    End If
                    ' Hours are added to the column of position k and to the total. For example,
                    ' 50 in year 1 and 100 in year 2 give Horas1Ano 50, Horas2Ano 100 and
                    ' HorasTotal 150. Two offers of the same subject in one class also add
                    ' together.
                    Dim h = RD(r, "cargahoraria")
                    Select Case k
                        Case 0 : dto.Horas1Ano += h
                        Case 1 : dto.Horas2Ano += h
                        Case 2 : dto.Horas3Ano += h
                    End Select
                    dto.HorasTotal += h
                Next
            Next
            Return res.Values.ToList()
        End Function

    End Class

    ''' <summary>Newer course rules (Portaria 235).</summary>
    Partial Public Class CursoServiceNew

        ''' <summary>
        ''' The first school year of the course offers that follow Portaria 235/2018 (the smallest
        ''' anoportaria235 set on a course, the given course's own when codigoCurso is given; 2018 when none is set).
        ''' </summary>
        Public Function GetAnoLetivoParaPortaria235(codigoCurso As String, soDoCurso As Boolean) As Integer
            Dim ano As Integer
            ' A non-empty code, or soDoCurso even without a code, reads that course's own value;
            ' with soDoCurso and a null code, the code looked up is "". Otherwise the smallest
            ' value over all courses is taken.
            If Not String.IsNullOrEmpty(codigoCurso) OrElse soDoCurso Then
                ano = PInt("SELECT anoportaria235 FROM curso WHERE codigo = @c", "c", If(codigoCurso, ""))
            Else
                ano = PInt("SELECT min(anoportaria235) FROM curso")
            End If
            ' A result of 0 is turned into 2018.
            Return If(ano = 0, 2018, ano)
        End Function

    End Class

    ''' <summary>Classes of the professional courses.</summary>
    Partial Public Class TurmaService

        ''' <summary>The name of the class: "1.º Ano TGPSI" (curricular year as "n.º Ano" with anoCurricular123).</summary>
        Public Function DaNomeDaTurma(idTurma As Integer, anoCurricular123 As Boolean) As String
            ' SqlNomeTurma supplies the ordem, ano and designacao columns read below.
            Dim dt = PQ(SqlNomeTurma, "t", idTurma)
            If dt.Rows.Count = 0 Then Return ""
            Dim r = dt.Rows(0)
            ' For example, ordem 1 gives "1.º Ano". When the flag is off or the order is 0, the
            ' year's own description is used.
            Dim ano = If(anoCurricular123 AndAlso RI(r, "ordem") > 0, RI(r, "ordem") & ".º Ano", RS(r, "ano"))
            ' Trim drops the leading space when the year text is empty.
            Return (ano & " " & RS(r, "designacao")).Trim()
        End Function

        ''' <summary>The composite name of a class: "1.º Ano (10.º Ano) TGPSI", the curricular year and the school year with the class name.</summary>
        Public Function DaNomeDaTurmaComposto(idTurma As Integer) As String
            Dim dt = PQ(SqlNomeTurma, "t", idTurma)
            If dt.Rows.Count = 0 Then Return ""
            Dim r = dt.Rows(0)
            Dim ano = RS(r, "ano")
            ' For example, ordem 1 with ano "10.º Ano" gives "1.º Ano (10.º Ano)", and with an
            ' empty ano just "1.º Ano". Order 0 keeps the description alone.
            If RI(r, "ordem") > 0 Then ano = RI(r, "ordem") & ".º Ano" & If(ano <> "", " (" & ano & ")", "")
            Return (ano & " " & RS(r, "designacao")).Trim()
        End Function

        ''' <summary>The first and last school years of the course offer of a class: "2021/2024".</summary>
        Public Function DaAnoInicioFimCurso(idTurma As Integer) As String
            ' A class without a curricular year is taken as first year, through coalesce(a.ordem,
            ' 1). The left join to ofertacurso leaves the stored start and end years null when
            ' there is no offer.
            Dim dt = PQ("SELECT o.anoinicio, o.anofim, t.anolectivo, coalesce(a.ordem, 1) AS ordem FROM turma t LEFT JOIN ofertacurso o ON o.pk_ofertacurso = t.numeroofertacurso " &
                        "LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano WHERE t.pk_turma = @t", "t", idTurma)
            If dt.Rows.Count = 0 Then Return ""
            Dim r = dt.Rows(0)
            Dim inicio = RI(r, "anoinicio"), fim = RI(r, "anofim")
            ' Without a stored start, it is derived as the class year minus (order − 1). For
            ' example, a third-year class of 2023 gives 2021. Math.Max keeps an order of 0 or less
            ' from pushing the start past the class year.
            If inicio = 0 Then inicio = RI(r, "anolectivo") - Math.Max(RI(r, "ordem"), 1) + 1
            ' A missing end becomes start + 3, so 2021 gives "2021/2024".
            If fim = 0 Then fim = inicio + 3
            Return inicio & "/" & fim
        End Function

        ''' <summary>The school year (grade key, e.g. 14, 15, 16 for the 10th to 12th) of a class.</summary>
        Public Function DaAnoDaTurmas(idTurma As Integer) As Integer
            ' This returns the same column as DaIDAnoPeloIDTurma.
            Return PInt("SELECT fk_ano FROM turma WHERE pk_turma = @t", "t", idTurma)
        End Function

        Private Function OrdemAnoCurricular(idTurma As Integer) As Integer
            ' The inner join means a class without an anocurricular row finds no order.
            ' DaLista3TurmasCurso uses only the values 1 to 3.
            Return PInt("SELECT a.ordem FROM turma t JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano WHERE t.pk_turma = @t", "t", idTurma)
        End Function

        Public Function DaIDAnoPeloIDTurma(idTurma As Integer) As Integer
            Return PInt("SELECT fk_ano FROM turma WHERE pk_turma = @t", "t", idTurma)
        End Function

        Public Function GetPKAnoTurma(idTurma As Integer) As Integer
            ' This is the same value as DaIDAnoPeloIDTurma.
            Return DaIDAnoPeloIDTurma(idTurma)
        End Function

        ''' <summary>The name of the school of a class.</summary>
        Public Function GetEscolaDaTurma(idTurma As Integer) As String
            Return PStr("SELECT e.nomeimpressao FROM turma t JOIN escola e ON e.pk_escola = t.fk_escola WHERE t.pk_turma = @t", "t", idTurma)
        End Function

        ''' <summary>The three classes (1st, 2nd, 3rd curricular year) of the course offer of a class; 0 for a year with none.</summary>
        Public Function DaLista3TurmasCurso(idTurma As Integer, idEscola As Integer) As List(Of Integer)
            ' The three slots start at 0, so a year with no class stays 0.
            Dim res As New List(Of Integer) From {0, 0, 0}
            ' The self join with x, the given class, finds every class with the same course and
            ' offer number, nulls matching nulls. An idEscola of 0 turns the school filter off,
            ' and classes with no school are always included. Sorting by school year, then key,
            ' lets the earliest class of each order win its slot.
            Dim dt = PQ("SELECT t.pk_turma, coalesce(a.ordem, 0) AS ordem FROM turma t JOIN turma x ON x.pk_turma = @t " &
                        "LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano " &
                        "WHERE t.fk_curso IS NOT DISTINCT FROM x.fk_curso AND t.numeroofertacurso IS NOT DISTINCT FROM x.numeroofertacurso " &
                        "AND (t.fk_escola IS NULL OR t.fk_escola = @e OR @e = 0) ORDER BY t.anolectivo, t.pk_turma", "t", idTurma, "e", idEscola)
            For Each r As DataRow In dt.Rows
                Dim ord = RI(r, "ordem")
                If ord >= 1 AndAlso ord <= 3 AndAlso res(ord - 1) = 0 Then res(ord - 1) = RI(r, "pk_turma")
            Next
            ' The given class is always placed when its own order is 1 to 3, even when the school
            ' filter left it out. It then overwrites whatever class held that slot.
            If Not res.Contains(idTurma) AndAlso idTurma > 0 Then
                Dim ano = OrdemAnoCurricular(idTurma)
                If ano >= 1 AndAlso ano <= 3 Then res(ano - 1) = idTurma
            End If
            Return res
        End Function

        ''' <summary>
        ''' The subjects offered to a class, by order. factorHoras is the length of a lesson in hours
        ''' (hours are not read by the callers); soComTurnos keeps only offers that have a shift.
        ''' </summary>
        Public Function DaListaDisciplinasTurma(idTurma As Integer, factorHoras As Double, soComTurnos As Boolean) As List(Of DTODisciplinasTurma)
            ' factorHoras is not used here, and the hours are not carried into the DTO.
            Return DisciplinasTurmaTabela(idTurma, soComTurnos).Rows.Cast(Of DataRow)().Select(Function(r) New DTODisciplinasTurma With {
                .Pk_Disciplina = RI(r, "pk_disciplina"), .Pk_OfertaCurricular = RI(r, "pk_ofertacurricular"), .NomeExtenso = RS(r, "nomeextenso"),
                .NomeAbreviado = RS(r, "sigla"), .Ordem = RI(r, "ordem"), .ID_ComponenteFormacao = RI(r, "fk_componenteformacao")}).ToList()
        End Function

        Private Function DisciplinasTurmaTabela(idTurma As Integer, soComTurnos As Boolean) As DataTable
            Dim sqlText = SqlDisciplinasOferta & "WHERE oc.fk_turma = @t "
            ' soComTurnos keeps only offers with at least one ofertaturno row.
            If soComTurnos Then sqlText &= "AND EXISTS (SELECT 1 FROM ofertaturno ot WHERE ot.fk_ofertacurricular = oc.pk_ofertacurricular) "
            Return PQ(sqlText & "ORDER BY mc.ordem, d.nomeextenso", "t", idTurma)
        End Function

        ''' <summary>The subjects of a class as a table: PK_Disciplina, NomeExtenso, NomeAbreviado, PK_OfertaCurricular, Ordem, ID_ComponenteFormacao, CargaHoraria (hours times factorHoras).</summary>
        Public Function DaListaDisciplinasTurmaDataTable(idTurma As Integer, factorHoras As Double) As DataTable
            Dim dt = NovaTabela("Disciplinas", "PK_Disciplina:Int32", "NomeExtenso", "NomeAbreviado", "PK_OfertaCurricular:Int32", "Ordem:Int32", "ID_ComponenteFormacao:Int32", "CargaHoraria:Double")
            For Each r As DataRow In DisciplinasTurmaTabela(idTurma, False).Rows
                ' Hours are scaled by factorHoras, so 100 with a factor of 0.75 gives 75.
                dt.Rows.Add(RI(r, "pk_disciplina"), RS(r, "nomeextenso"), RS(r, "sigla"), RI(r, "pk_ofertacurricular"), RI(r, "ordem"), RI(r, "fk_componenteformacao"), RD(r, "cargahoraria") * factorHoras)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The subjects common to the classes given (a course's three years), by order, as keys
        ''' "id#name#order#training component#curricular offer", the offer being the subject's in the first
        ''' class of the list that has it.
        ''' </summary>
        Public Function DaListaDisciplinasTurma3Anos(turmas As List(Of Integer), abreviado As Boolean) As List(Of String)
            Dim res As New List(Of String)
            ' A null list is taken as empty, non-positive ids are dropped, and the order is kept,
            ' because array_position uses it to pick the offer.
            Dim ids = If(turmas, New List(Of Integer)).Where(Function(x) x > 0).ToArray()
            ' There is one row per subject found in any of the classes. Name, sigla, order and
            ' component are the minimums across those classes. The offer comes from the class
            ' earliest in the list, with ties going to the lowest offer key. ORDER BY 4, 2 sorts
            ' by order, then name.
            For Each r As DataRow In PQ("SELECT x.pk_disciplina, min(x.nomeextenso) AS nomeextenso, min(x.sigla) AS sigla, min(x.ordem) AS ordem, min(x.componente) AS componente, " &
                                       "(array_agg(x.pk_ofertacurricular ORDER BY array_position(@t, x.fk_turma), x.pk_ofertacurricular))[1] AS oferta " &
                                       "FROM (" & SqlDisciplinasOferta & "WHERE oc.fk_turma = ANY(@t)) x " &
                                       "GROUP BY x.pk_disciplina ORDER BY 4, 2", "t", ids).Rows
                ' A "#" inside the component text is replaced by a space so it cannot add a field.
                ' An example key is "12#Matemática#3#Científica#45".
                res.Add(RI(r, "pk_disciplina") & "#" & If(abreviado, RS(r, "sigla"), RS(r, "nomeextenso")) & "#" & RI(r, "ordem") & "#" & RS(r, "componente").Replace("#", " ") & "#" & RI(r, "oferta"))
            Next
            Return res
        End Function

        ''' <summary>The students of a class by order number; incluirTodos False leaves out enrolments in an inactive situation.</summary>
        Public Function DaListaAlunosTurma(idTurma As Integer, Optional incluirTodos As Boolean = True) As List(Of DTOListaAlunosDirectorTurma)
            ' When incluirTodos is False, an enrolment whose situation row is missing or has a
            ' null activa still counts as active, through coalesce to true.
            Return PQ(SqlAlunosTurma & "WHERE m.fk_turma = @t " & If(incluirTodos, "", "AND coalesce(s.activa, true) ") & "ORDER BY m.numeroordemturma, i.nome", "t", idTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOListaAlunosDirectorTurma With {
                    .IDMatricula = RI(r, "pk_matricula"), .FK_Aluno = RI(r, "fk_aluno"), .Processo = RI(r, "numeroprocesso"),
                    .NomeAluno = RS(r, "nome"), .NumOrdem = RI(r, "numeroordemturma")}).ToList()
        End Function

        ''' <summary>The class director(s) of a class.</summary>
        Public Function DaDadosDirectorTurma(idTurma As Integer) As List(Of InovarServices.DALDTOs.DTOProfessores)
            ' Index 0 is empty so that day numbers 1 to 7 index straight in, with 1 as Domingo.
            Dim dias = {"", "Domingo", "Segunda-feira", "Terça-feira", "Quarta-feira", "Quinta-feira", "Sexta-feira", "Sábado"}
            ' An empty short name falls back to the full name, and a day outside 1 to 7 gives an
            ' empty day text.
            Return PQ("SELECT p.pk_professor, p.nome, coalesce(p.nomereduzido, '') AS nomereduzido, t.diaatendimento, t.horaatendimento FROM turma t " &
                      "JOIN professor p ON p.pk_professor = t.fk_professordirectorturma WHERE t.pk_turma = @t", "t", idTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New InovarServices.DALDTOs.DTOProfessores With {.PK_Professor = RI(r, "pk_professor"), .Nome = RS(r, "nome"),
                    .NomeReduzido = If(RS(r, "nomereduzido") <> "", RS(r, "nomereduzido"), RS(r, "nome")),
                    .DiaAtendimentoTexto = If(RI(r, "diaatendimento") >= 1 AndAlso RI(r, "diaatendimento") <= 7, dias(RI(r, "diaatendimento")), ""),
                    .HoraAtendimento = RS(r, "horaatendimento")}).ToList()
        End Function

        ''' <summary>The school's classes of a school year (tipo 1: only those with students).</summary>
        Public Function DaListaTurmasDisponiveis(idEscola As Integer, anoLectivo As Integer, tipo As Integer, anoCurricular123 As Boolean) As List(Of DTOTurmas)
            Dim sqlText = "SELECT t.pk_turma, t.designacao, t.fk_ano, coalesce(a.descricao, '') AS ano, a.ordem, coalesce(c.designacao, '') AS curso FROM turma t " &
                          "LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano LEFT JOIN curso c ON c.pk_curso = t.fk_curso " &
                          "WHERE t.anolectivo = @a AND (t.fk_escola = @e OR t.fk_escola IS NULL) "
            ' tipo 1 needs at least one enrolment row in the class; any other tipo adds no filter.
            If tipo = 1 Then sqlText &= "AND EXISTS (SELECT 1 FROM matricula m WHERE m.fk_turma = t.pk_turma) "
            ' The year text is built as in DaNomeDaTurma, with the course name in brackets, for
            ' example "1.º Ano (TGPSI)".
            Return PQ(sqlText & "ORDER BY a.ordem, t.designacao", "a", anoLectivo, "e", idEscola).Rows.Cast(Of DataRow)().Select(Function(r) New DTOTurmas With {
                .PK_Turma = RI(r, "pk_turma"), .Nome_Turma = RS(r, "designacao"), ._FKAnoTurma = RI(r, "fk_ano"),
                .Ano_Turma = If(anoCurricular123 AndAlso RI(r, "ordem") > 0, RI(r, "ordem") & ".º Ano", RS(r, "ano")) & " (" & RS(r, "curso") & ")"}).ToList()
        End Function

        ''' <summary>A grade kept as text ("14", "14,5"); 0 when it is no number.</summary>
        Friend Shared Function NotaNumero(nota As String) As Double
            Dim d As Double
            ' The comma is changed to a dot and the text parsed with the invariant culture, so
            ' "14,5" gives 14.5 whatever the machine's culture. A null or non-numeric text gives
            ' 0.
            If Double.TryParse(If(nota, "").Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
            Return 0
        End Function

        ''' <summary>The students of a class with a final project (PAP).</summary>
        Public Function DaListaAlunosPAP(idTurma As Integer) As List(Of DTOAlunosPAP)
            ' The grade date is written as dd-MM-yyyy, and a missing date gives "". Students with
            ' no identaluno row still appear, with process 0 and an empty name.
            Return PQ("SELECT p.pk_matriculaalunopap, coalesce(i.numeroprocesso, 0) AS numeroprocesso, coalesce(i.nome, '') AS nome, p.projecto, p.nota, p.datanota " &
                      "FROM matriculaalunopap p LEFT JOIN identaluno i ON i.pk_identaluno = p.fk_aluno WHERE p.fk_turma = @t ORDER BY i.nome", "t", idTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunosPAP With {
                    .PK_MatriculaAlunoPAP = RI(r, "pk_matriculaalunopap"), .Processo = RI(r, "numeroprocesso"), .Nome = RS(r, "nome"),
                    .Projecto = RS(r, "projecto"), .Nota_PAP = NotaNumero(RS(r, "nota")),
                    .Data_Nota = If(RDN(r, "datanota").HasValue, RDN(r, "datanota").Value.ToString("dd-MM-yyyy"), "")}).ToList()
        End Function

    End Class

    Partial Public Class TurmaWebService

        ''' <summary>The first school year of the course offer of a class (or of the class of an enrolment).</summary>
        Public Function GetAnoInicialCursoDaOferta_PelaOfertaOuMatriculaIDTurma(idOferta As Integer, idMatricula As Integer, idTurma As Integer) As Integer
            ' The class is chosen in this order: the one given, else the enrolment's class, else
            ' the lowest-key class with that offer number.
            If idTurma = 0 AndAlso idMatricula > 0 Then idTurma = PInt("SELECT fk_turma FROM matricula WHERE pk_matricula = @m", "m", idMatricula)
            If idTurma = 0 AndAlso idOferta > 0 Then idTurma = PInt("SELECT min(pk_turma) FROM turma WHERE numeroofertacurso = @o", "o", idOferta)
            Dim s = New TurmaService().DaAnoInicioFimCurso(idTurma)
            If s = "" Then Return 0
            ' This takes the start part of "start/end", so "2021/2024" gives 2021. An empty result
            ' from DaAnoInicioFimCurso gives 0 instead.
            Return CInt(s.Split("/"c)(0))
        End Function

        ''' <summary>True when the school year of the class overlaps the dates given.</summary>
        Public Function CheckTurmaPertenceAsDatas(idTurma As Integer, dataInicio As Date, dataFim As Date) As Boolean
            If idTurma = 0 Then Return False
            Dim ano = PInt("SELECT anolectivo FROM turma WHERE pk_turma = @t", "t", idTurma)
            If ano = 0 Then Return False
            ' The school year runs from 1 September of anolectivo to 31 August of the next year,
            ' and the overlap test includes both ends. For example, 2023 with dates from 1 July to
            ' 30 September 2024 gives True.
            Dim inicio = New Date(ano, 9, 1), fim = New Date(ano + 1, 8, 31)
            Return inicio <= dataFim AndAlso fim >= dataInicio
        End Function

        Private Function NomeProfessorDaTurma(coluna As String, idTurma As Integer, reduzido As Boolean) As String
            ' The column name goes into the SQL text rather than being bound as a parameter, so it
            ' must name one of turma's professor key columns, as the two wrappers below pass.
            Dim dt = PQ("SELECT p.nome, p.nomereduzido FROM turma t JOIN professor p ON p.pk_professor = t." & coluna & " WHERE t.pk_turma = @t", "t", idTurma)
            If dt.Rows.Count = 0 Then Return ""
            Dim nome = RS(dt.Rows(0), "nome")
            ' A stored short name is preferred; otherwise one is built from the full name by
            ' UtilService.DaNomeReduzido.
            If reduzido Then Return If(RS(dt.Rows(0), "nomereduzido") <> "", RS(dt.Rows(0), "nomereduzido"), New UtilService().DaNomeReduzido(nome))
            Return nome
        End Function

        Public Function DaNomeDirectorTurmaTurma(idTurma As Integer, reduzido As Boolean) As String
            Return NomeProfessorDaTurma("fk_professordirectorturma", idTurma, reduzido)
        End Function

        Public Function DaNomeDirectorCursoTurma(idTurma As Integer, reduzido As Boolean) As String
            Return NomeProfessorDaTurma("fk_professordirectorcurso", idTurma, reduzido)
        End Function

        Private Function NomeAlunoDaTurma(coluna As String, idTurma As Integer, reduzido As Boolean) As String
            ' The turma column holds an enrolment key, not a student key; the student is reached
            ' through matricula.fk_aluno.
            Dim nome = PStr("SELECT i.nome FROM turma t JOIN matricula m ON m.pk_matricula = t." & coluna & " JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE t.pk_turma = @t", "t", idTurma)
            ' Students have no stored short name here, so the reduced form is always built from
            ' the full name.
            Return If(reduzido, New UtilService().DaNomeReduzido(nome), nome)
        End Function

        ''' <summary>The class delegate (turma.fk_delegado, an enrolment).</summary>
        Public Function GetNomeDelegadoTurma(idTurma As Integer, reduzido As Boolean) As String
            Return NomeAlunoDaTurma("fk_delegado", idTurma, reduzido)
        End Function

        Public Function GetNomeSubDelegadoTurma(idTurma As Integer, reduzido As Boolean) As String
            Return NomeAlunoDaTurma("fk_subdelegado", idTurma, reduzido)
        End Function

        ''' <summary>The students of a class with their situation, by order number.</summary>
        Public Function GetListaAlunosTurma_InovarAlunos(idTurma As Integer) As List(Of DTOAlunoTurma_InovarAlunos)
            Return PQ(SqlAlunosTurma & "WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, i.nome", "t", idTurma).Rows.Cast(Of DataRow)().Select(Function(r)
                Dim nasc = RDN(r, "nascimento")
                Dim idade = 0
                If nasc.HasValue Then
                    ' Age is the difference in years, less one when this year's birthday is still
                    ' ahead. For example, born 5 October 2010 and checked on 1 June 2024: 14, and
                    ' since 1 June 2010 is before the birth date, the result is 13.
                    idade = Date.Today.Year - nasc.Value.Year
                    If nasc.Value.Date > Date.Today.AddYears(-idade) Then idade -= 1
                End If
                Dim ds = RDN(r, "datasituacao")
                ' A missing situation date gives "", otherwise the date is written as dd-MM-yyyy.
                Return New DTOAlunoTurma_InovarAlunos With {
                    ._IDMatricula = RI(r, "pk_matricula"), ._FKAluno = RI(r, "fk_aluno"), ._Processo = RI(r, "numeroprocesso"), ._NomeAluno = RS(r, "nome"),
                    ._NumOrdem = RI(r, "numeroordemturma"), ._Idade = idade, ._SituacaoMatricula = RS(r, "situacao"),
                    ._DataSituacaoMatricula = If(ds.HasValue, ds.Value.ToString("dd-MM-yyyy"), "")}
            End Function).ToList()
        End Function

    End Class

End Namespace
