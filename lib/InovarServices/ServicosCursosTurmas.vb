Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    Partial Public Class DTODisciplinasTurma
        ''' <summary>
        ''' FK_Turma through Ano are plain values that the long constructor fills; the parameterless
        ''' constructor leaves them at 0 or False, and Categoria at "".
        ''' </summary>
        Public Property FK_Turma As Integer
        Public Property FK_Curso As Integer
        Public Property FK_ComponenteFormacao As Integer
        Public Property Opcional As Boolean
        Public Property Categoria As String = ""
        Public Property FK_NivelEnsino As Integer
        Public Property NumeroAlunos As Integer
        Public Property Ano As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies each argument into its property. fkDisciplina goes into both FK_Disciplina and
        ''' PK_Disciplina, and nome into both Nome and Disciplina, so readers of either name see the
        ''' same value. A Nothing nome, abreviatura, turno or categoria becomes "", so those strings
        ''' never need a null check.
        ''' </summary>
        Public Sub New(fkDisciplina As Integer, fkOfertaCurricular As Integer, fkGrupoOpcaoDisciplinar As Integer, ordem As Integer, idTipo As Integer,
                       nome As String, abreviatura As String, cargaHorariaSemanal As Decimal, turno As String, fkTurma As Integer, fkCurso As Integer,
                       fkComponenteFormacao As Integer, opcional As Boolean, categoria As String, fkNivelEnsino As Integer, ensinoArticulado As Boolean,
                       numeroAlunos As Integer, ano As Integer)
            Me.FK_Disciplina = fkDisciplina : Me.PK_Disciplina = fkDisciplina : Me.FK_OfertaCurricular = fkOfertaCurricular
            Me.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar : Me.Ordem = ordem : Me.IDTipo = idTipo
            Me.Nome = If(nome, "") : Me.Disciplina = Me.Nome : Me.Abreviatura = If(abreviatura, "")
            Me.CargaHorariaSemanal = cargaHorariaSemanal : Me.Turno = If(turno, "") : Me.FK_Turma = fkTurma : Me.FK_Curso = fkCurso
            Me.FK_ComponenteFormacao = fkComponenteFormacao : Me.Opcional = opcional : Me.Categoria = If(categoria, "")
            Me.FK_NivelEnsino = fkNivelEnsino : Me.EnsinoArticulado = ensinoArticulado : Me.NumeroAlunos = numeroAlunos : Me.Ano = ano
        End Sub
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class CurriculosService
        ''' <summary>Per class: the course's id and name, as a list (Item(0) id, Item(1) name).</summary>
        Public Function DaIDNomeCursoPelasTurmas(pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, List(Of String))
            ' Turns the input into a List and passes it to the overload that takes one. Each value
            ' is then rebuilt with ToList, so every key maps to a List(Of String) of its own. A
            ' Nothing pksTurma makes ToList throw.
            Return DaIDNomeCursoPelasTurmas(pksTurma.ToList()).ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value.ToList())
        End Function
    End Class

End Namespace

Namespace InovarServices.EMAIL

    ''' <summary>
    ''' Writes e-mails, attachments included, as .eml files into the folder that the setting
    ''' "PastaEmail" names (the program's outbox), from where the mail server's pickup takes them.
    ''' </summary>
    Partial Public Class EmailService

        ''' <summary>Returns "" when the message was written, else the error's text.</summary>
        Public Function SendEmailComAnexos_V2(nomeRemetente As String, servidorSmtp As String, loginSmtp As String, passwordSmtp As String, portaSmtp As Integer,
                                              enableSsl As Boolean, assunto As String, deEmail As String, paraEmail As String, corpo As String,
                                              anexos As List(Of DTOAnexoEmail), nomeAmigavel As String, responderPara As String,
                                              copiaPara As List(Of String)) As String
            ' Every exception, such as a malformed address or a folder that cannot be written, is
            ' caught and its message returned. Callers test the result against "" instead of
            ' catching.
            Try
                ' The folder comes from the appSettings key PastaEmail. When that key is missing
                ' or empty, a message is returned before any file or address is touched.
                Dim pasta As String = System.Configuration.ConfigurationManager.AppSettings("PastaEmail")
                If String.IsNullOrEmpty(pasta) Then Return "A pasta de envio de emails (PastaEmail) não está configurada."
                ' CreateDirectory does nothing when the folder exists. It is needed because Send
                ' with a pickup directory fails when the folder is absent.
                IO.Directory.CreateDirectory(pasta)
                Using msg As New System.Net.Mail.MailMessage()
                    ' nomeAmigavel is used as the display name when it is given, else
                    ' nomeRemetente. An invalid deEmail throws here and the Catch returns the
                    ' error.
                    msg.From = New System.Net.Mail.MailAddress(deEmail, If(String.IsNullOrEmpty(nomeAmigavel), nomeRemetente, nomeAmigavel))
                    For Each p In If(paraEmail, "").Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                        msg.To.Add(p.Trim())
                    Next
                    If copiaPara IsNot Nothing Then
                        ' Blank or whitespace-only copy addresses are skipped rather than failing
                        ' the whole message.
                        For Each c In copiaPara.Where(Function(x) Not String.IsNullOrWhiteSpace(x))
                            msg.CC.Add(c.Trim())
                        Next
                    End If
                    If Not String.IsNullOrWhiteSpace(responderPara) Then msg.ReplyToList.Add(responderPara.Trim())
                    msg.Subject = If(assunto, "")
                    msg.Body = If(corpo, "")
                    If anexos IsNot Nothing Then
                        ' Attachments with no content are skipped. Each of the others wraps its
                        ' bytes in a MemoryStream that is released when the message is disposed.
                        For Each a In anexos.Where(Function(x) x.Conteudo IsNot Nothing)
                            msg.Attachments.Add(New System.Net.Mail.Attachment(New IO.MemoryStream(a.Conteudo), a.NomeFicheiro))
                        Next
                    End If
                    ' With SpecifiedPickupDirectory the client opens no connection. Send only
                    ' writes the message as an .eml file into the folder.
                    Using client As New System.Net.Mail.SmtpClient()
                        client.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.SpecifiedPickupDirectory
                        ' The pickup location must be an absolute path, so a relative PastaEmail
                        ' is resolved against the process's current directory.
                        client.PickupDirectoryLocation = IO.Path.GetFullPath(pasta)
                        client.Send(msg)
                    End Using
                End Using
                ' An empty string is the success signal; any other result is an error text.
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario

    Partial Public Class ImpressoesService
        ''' <summary>The exam phases the S03 sheet shows.</summary>
        Public Enum FaseS03Ex
            ''' <summary>
            ''' The members take the default values 0, 1 and 2 in this order, so any stored number
            ''' depends on keeping it.
            ''' </summary>
            Todas
            Fase01
            Fase02
        End Enum
    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario

    Partial Public Class ImpressoesService

        ''' <summary>The annual grade sheet of a secondary class (S03G): per student, per subject, the grades of each term or moment, CIF and CF.</summary>
        Public Class DTOS03GTelerik
            ''' <summary>
            ''' One entry per student kept, in the order the class list returns them.
            ''' </summary>
            Public Property alunos As New List(Of Aluno)
            ''' <summary>
            ''' Either "" or "Disciplinas obrigatórias: " followed by the abbreviations joined with
            ''' "; ".
            ''' </summary>
            Public Property alineas As String = ""
            Public Property lengedaNotas As String = ""

            Public Class Aluno
                ''' <summary>
                ''' The enrolment key, which is also used to look up the student's averbamento.
                ''' </summary>
                Public Property pkMatricula As Integer
                Public Property nome As String = ""
                Public Property numProcesso As String = ""
                Public Property numMatricula As String = ""
                Public Property averbamento As String = ""
                Public Property disciplinas As New List(Of Disciplina)
            End Class

            Public Class Disciplina
                ''' <summary>
                ''' This is the same instance passed in lDiscp, shared by every student's entry for
                ''' that subject.
                ''' </summary>
                Public Property dtoDisciplina As DTODisciplinasTurma
                ''' <summary>
                ''' The last non-empty grade in avaliacoes, or "" when there is none.
                ''' </summary>
                Public Property cif As String = ""
                ''' <summary>
                ''' The exam's final grade when there is one, else the same value as cif.
                ''' </summary>
                Public Property cf As String = ""
                ''' <summary>
                ''' One entry per term or moment, in the same order for every subject. An entry
                ''' holds "" when it has no grade, so the columns stay aligned.
                ''' </summary>
                Public Property avaliacoes As New List(Of Avaliacao)
            End Class

            Public Class Avaliacao
                ''' <summary>
                ''' The moment's short designation, or "1º P" to "3º P" for terms.
                ''' </summary>
                Public Property momento As String = ""
                Public Property avaliacao As String = ""
            End Class
        End Class

        ''' <summary>
        ''' The students of the class (active at the end of the year) with, for each subject of
        ''' lDiscp, the grade of each term (or of each moment when turmaComSemestres), CIF (the
        ''' last grade given) and CF (the exam's final grade, else CIF).
        ''' </summary>
        Public Function ImprimirMapa003AnualTelerik(idTurma As Integer, lDiscp As List(Of DTODisciplinasTurma), numPautaTurmaProcesso As Boolean, anoLectivo As Integer,
                                                    ordenarAlfabeticamente As Boolean, momentos As List(Of InovarDal.IdentOrmModel.OrganizacaoPeriodo), turmaComSemestres As Boolean,
                                                    formatoNome As FormatoNomeAluno) As DTOS03GTelerik
            Dim res As New DTOS03GTelerik
            ' When lDiscp is Nothing, the students are still listed but with no subjects.
            Dim disciplinas = If(lDiscp, New List(Of DTODisciplinasTurma))
            ' Each item pairs a column label with that column's grades, keyed by Chave(enrolment,
            ' subject).
            Dim notas As New List(Of Tuple(Of String, Dictionary(Of String, String)))
            ' Moments are used only when the class uses semesters and at least one moment is
            ' given. Otherwise the three classic terms are used, even for a semester class.
            If turmaComSemestres AndAlso momentos IsNot Nothing AndAlso momentos.Count > 0 Then
                For Each mo In momentos
                    ' Each moment's grades are requested by its id, with period 0.
                    notas.Add(Tuple.Create(If(mo.DesignacaoCurta, ""), EnsinoBasico.Impressao.PautaTurma.Notas(idTurma, 0, mo.Id, False)))
                Next
            Else
                For p = 1 To 3
                    ' Each term's grades are requested by period number, with moment 0.
                    notas.Add(Tuple.Create(p & "º P", EnsinoBasico.Impressao.PautaTurma.Notas(idTurma, p, 0, False)))
                Next
            End If
            Dim exames As New Dictionary(Of String, String)
            ' Exams with no school year count for every year, and a missing phase counts as 1.
            ' Rows come in ascending phase order, so a later phase overwrites an earlier one. For
            ' example, phase 1 "12" and phase 2 "14" leave "14".
            For Each e As DataRow In Db.Q("SELECT p.fk_matricula, p.fk_disciplina, coalesce(p.cf, '') AS cf FROM provaexame p JOIN matricula m ON m.pk_matricula = p.fk_matricula " &
                                          "WHERE m.fk_turma = @t AND (p.anolectivo IS NULL OR p.anolectivo = @a) AND coalesce(p.cf, '') <> '' ORDER BY coalesce(p.fase, 1)", "t", idTurma, "a", anoLectivo).Rows
                exames(EnsinoBasico.Impressao.PautaTurma.Chave(Db.I(e, "fk_matricula"), Db.I(e, "fk_disciplina"))) = Db.Str(e, "cf").Trim()
            Next
            ' Keyed by enrolment; a student missing from it gets an empty averbamento.
            Dim averb = EnsinoBasico.Impressao.PautaTurma.Averbamentos(idTurma, 3)
            ' The last day of August of the following calendar year; for example, anoLectivo 2023
            ' gives 2024-08-31. Math.Max keeps the date valid when anoLectivo is 0 or negative.
            Dim fimAno = New Date(Math.Max(anoLectivo, 1) + 1, 8, 31)
            For Each a As DataRow In EnsinoBasico.Impressao.PautaTurma.Alunos(idTurma, fimAno, numPautaTurmaProcesso, ordenarAlfabeticamente).Rows
                ' Students who have left by fimAno are omitted from the sheet.
                If EnsinoBasico.Impressao.PautaTurma.Saiu(a, fimAno) Then Continue For
                Dim pkMat = Db.I(a, "pk_matricula")
                Dim al As New DTOS03GTelerik.Aluno With {.pkMatricula = pkMat, .nome = EnsinoBasico.Impressao.PautaTurma.NomeAluno(Db.Str(a, "nome"), formatoNome),
                    .numProcesso = CStr(Db.I(a, "processo")), .numMatricula = CStr(Db.I(a, "numero")), .averbamento = If(averb.ContainsKey(pkMat), averb(pkMat), "")}
                For Each dsc In disciplinas
                    ' FK_Disciplina is used, falling back to PK_Disciplina when it is 0. The key
                    ' is built with the same Chave as the exam keys, so both lookups match.
                    Dim k = EnsinoBasico.Impressao.PautaTurma.Chave(pkMat, If(dsc.FK_Disciplina <> 0, dsc.FK_Disciplina, dsc.PK_Disciplina))
                    Dim disc As New DTOS03GTelerik.Disciplina With {.dtoDisciplina = dsc}
                    For Each n In notas
                        disc.avaliacoes.Add(New DTOS03GTelerik.Avaliacao With {.momento = n.Item1, .avaliacao = If(n.Item2.ContainsKey(k), n.Item2(k), "")})
                    Next
                    ' For example, the grades "12", "13" and "" give "13". When all grades are
                    ' empty, the result is "".
                    disc.cif = If(disc.avaliacoes.LastOrDefault(Function(x) x.avaliacao <> "")?.avaliacao, "")
                    disc.cf = If(exames.ContainsKey(k), exames(k), disc.cif)
                    al.disciplinas.Add(disc)
                Next
                res.alunos.Add(al)
            Next
            res.lengedaNotas = EnsinoBasico.Impressao.PautaTurma.LegendaNotas(idTurma)
            ' Holds the distinct, sorted abbreviations of the class's subjects that have no option
            ' group. nomereduzido is used first, then nomeextenso, and empty names are dropped.
            res.alineas = String.Join("; ", Db.Q("SELECT DISTINCT coalesce(d.nomereduzido, d.nomeextenso, '') AS abrev FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                                                 "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE oc.fk_turma = @t AND mc.fk_grupoopcaodisciplinar IS NULL ORDER BY 1", "t", idTurma) _
                                                 .Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "abrev")).Where(Function(s) s <> ""))
            ' The prefix is added only when at least one subject was found.
            If res.alineas <> "" Then res.alineas = "Disciplinas obrigatórias: " & res.alineas
            Return res
        End Function

    End Class

End Namespace

Namespace InovarServices

    Partial Public Class AccoesDisciplinaresService

        ''' <summary>A disciplinary measure of a student: its date and what it was.</summary>
        Public Class DTORegistoDisciplinar
            ''' <summary>
            ''' The enrolment from the input set that matched the measure, not the student.
            ''' </summary>
            Public Property IdMatricula As Integer
            Public Property DataOcorrencia As Date
            Public Property DescricaoMotivo As String = ""
        End Class

        ''' <summary>The disciplinary measures (in the application's records) of the students of the enrolments, in the enrolments' classes, by date.</summary>
        Public Function GetRegistosDisciplinares_Matriculas(idsMatriculas As IEnumerable(Of Integer), app As InovarMais.Core.Shared.AppItem) As List(Of DTORegistoDisciplinar)
            ' A measure counts only when both its student and its class match the enrolment, and
            ' only for this application. A Nothing or empty set of ids yields an empty list.
            Return Db.Q("SELECT m.pk_matricula, a.datamedida, coalesce(a.descricao, '') AS descricao FROM accaodisciplinar a JOIN matricula m ON m.fk_aluno = a.fk_aluno AND m.fk_turma = a.fk_turma " &
                        "WHERE m.pk_matricula = ANY(@m) AND a.app = @a ORDER BY a.datamedida", "m", Db.Arr(If(idsMatriculas, New Integer() {})), "a", CInt(app)) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTORegistoDisciplinar With {.IdMatricula = Db.I(r, "pk_matricula"), .DataOcorrencia = Db.D(r, "datamedida"),
                                                                                               .DescricaoMotivo = Db.Str(r, "descricao")}).ToList()
        End Function

    End Class

    Partial Public Class CursoArtisticoHelper
        ''' <summary>The school year of an enrolment: the year it was enrolled in within the class (matricula.fk_anonaturma), else the class's year.</summary>
        Public Shared Function DaIdAnoEscolaridadeMatricula(idMatricula As Integer, idAnoTurma As Integer, idTurma As Integer) As Integer
            ' The result is 0 when the enrolment has no year of its own or does not belong to
            ' idTurma. In both cases idAnoTurma is used; for example, fk_anonaturma 7 gives 7,
            ' while NULL gives idAnoTurma.
            Dim ano = Db.Int("SELECT coalesce(fk_anonaturma, 0) FROM matricula WHERE pk_matricula = @m AND fk_turma = @t", "m", idMatricula, "t", idTurma)
            Return If(ano > 0, ano, idAnoTurma)
        End Function
    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario

    Partial Public Class TurmaService

        ''' <summary>A class a student had: its id, year (id and name) and name.</summary>
        Public Class DTOTurmaDoAluno
            Public Property idTurma As Integer
            ''' <summary>
            ''' 0 when the class has no year; ano is then "".
            ''' </summary>
            Public Property idAno As Integer
            Public Property ano As String = ""
            Public Property turma As String = ""
            Public Property anoLectivo As Integer
        End Class

        ''' <summary>The classes the student of the enrolment was enrolled in, in the enrolment's school year, oldest first.</summary>
        Public Function DaListaTurmasDoAluno(idMatricula As Integer) As List(Of DTOTurmaDoAluno)
            ' Starts from the given enrolment and finds every enrolment of the same student in a
            ' class with the same school year, where a NULL year matches only another NULL year.
            ' The results are grouped per class and ordered by the earliest enrolment date, then
            ' by class id. An unknown idMatricula gives an empty list.
            Return Db.Q("SELECT DISTINCT t.pk_turma, coalesce(t.fk_ano, 0) AS fk_ano, coalesce(a.designacao, '') AS ano, coalesce(t.designacao, '') AS turma, coalesce(t.anolectivo, 0) AS anolectivo, " &
                        "min(m.datamatricula) AS desde FROM matricula m0 JOIN turma t0 ON t0.pk_turma = m0.fk_turma JOIN matricula m ON m.fk_aluno = m0.fk_aluno " &
                        "JOIN turma t ON t.pk_turma = m.fk_turma AND coalesce(t.anolectivo, 0) = coalesce(t0.anolectivo, 0) LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
                        "WHERE m0.pk_matricula = @m GROUP BY t.pk_turma, t.fk_ano, a.designacao, t.designacao, t.anolectivo ORDER BY desde, t.pk_turma", "m", idMatricula) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOTurmaDoAluno With {.idTurma = Db.I(r, "pk_turma"), .idAno = Db.I(r, "fk_ano"), .ano = Db.Str(r, "ano"),
                                                                                        .turma = Db.Str(r, "turma"), .anoLectivo = Db.I(r, "anolectivo")}).ToList()
        End Function

    End Class

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The year's grades of an enrolment in one class (S10): one row per subject with the
        ''' three terms' grades and the absences (as EB014), and Exame, the exam's grade
        ''' (provaexame); exams of subjects the class lacks come in as rows when incluirExamesExternos.
        ''' </summary>
        Public Function ImprimirS10(idMatricula As Integer, idTurma As Integer, anoLectivo As Integer, inicio As Date, fim As Date, incluirExamesExternos As Boolean) As DataTable
            ' Uses an enrolment of the same student in idTurma when one exists. If there is none,
            ' idMatricula itself is used, and the exam query below uses the same value.
            Dim pkMatTurma = Db.Int("SELECT coalesce((SELECT m.pk_matricula FROM matricula m JOIN matricula m0 ON m0.fk_aluno = m.fk_aluno WHERE m0.pk_matricula = @m AND m.fk_turma = @t LIMIT 1), @m)",
                                    "m", idMatricula, "t", idTurma)
            ' The rows and column order come from the EB014 map for that enrolment. Rows.Add
            ' further down relies on this order.
            Dim dt = New EnsinoBasico.ImpressoesService().ImprimirMapa014(pkMatTurma, idTurma, anoLectivo, inicio, fim, Nothing, False, False)
            ' The new column is last, and each row starts at "" so subjects without an exam show
            ' blank rather than DBNull.
            dt.Columns.Add("Exame", GetType(String))
            For Each r As DataRow In dt.Rows
                r("Exame") = ""
            Next
            ' Returns the enrolment's exams for this year or with no year, in ascending phase
            ' order so the last phase wins. daturma tells whether the class offers the subject.
            For Each e As DataRow In Db.Q("SELECT coalesce(d.nomeextenso, d.nome, '') AS nome, coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, '') AS abrev, coalesce(p.nota, '') AS nota, " &
                                          "EXISTS (SELECT 1 FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular WHERE oc.fk_turma = @t AND mc.fk_disciplina = p.fk_disciplina) AS daturma " &
                                          "FROM provaexame p JOIN disciplina d ON d.pk_disciplina = p.fk_disciplina WHERE p.fk_matricula = @m AND (p.anolectivo IS NULL OR p.anolectivo = @a) ORDER BY coalesce(p.fase, 1)",
                                          "t", idTurma, "m", pkMatTurma, "a", anoLectivo).Rows
                ' Exams are matched to rows by subject name alone. An exam whose name differs from
                ' every row's Disciplina is treated as having no row.
                Dim linha = dt.Rows.Cast(Of DataRow)().FirstOrDefault(Function(x) Db.Str(x, "Disciplina") = Db.Str(e, "nome"))
                If linha Is Nothing Then
                    ' An unmatched exam becomes a new row only when incluirExamesExternos is True
                    ' and the class does not offer the subject. Otherwise it is dropped.
                    If Not incluirExamesExternos OrElse CBool(e("daturma")) Then Continue For
                    ' The values are positional, following the table's first seven columns: name,
                    ' abbreviation, "--" for each term, then 0 and 0. Exame is filled on the next
                    ' step.
                    linha = dt.Rows.Add(Db.Str(e, "nome"), Db.Str(e, "abrev"), "--", "--", "--", 0, 0)
                End If
                ' A later phase overwrites the grade set by an earlier one.
                linha("Exame") = Db.Str(e, "nota").Trim()
            Next
            Return dt
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    Partial Public Class DTOAlunoPropostaAvaliacao
        ''' <summary>The situation (situacaomatricula) of the pupil's line of the subject.</summary>
        Public Property FK_SituacaoDisciplina As Integer
        ''' <summary>The subject of the proposals.</summary>
        Public Property PK_Disciplina As Integer

        ''' <summary>
        ''' Filled on the first read of any NotaXXAno and kept for the object's lifetime, so later
        ''' database changes are not seen.
        ''' </summary>
        Private _notasAno As Dictionary(Of Integer, String)

        ''' <summary>The pupil's final grade in the subject in the 10th, 11th and 12th years (the exam's final grade, else the 3rd term's; "" when none).</summary>
        Public ReadOnly Property Nota10Ano As String
            Get
                ' Reads the entry for year 10 from the shared cache.
                Return NotaAno(10)
            End Get
        End Property

        Public ReadOnly Property Nota11Ano As String
            Get
                Return NotaAno(11)
            End Get
        End Property

        Public ReadOnly Property Nota12Ano As String
            Get
                Return NotaAno(12)
            End Get
        End Property

        ''' <summary>
        ''' Loads one row per enrolment of the student, ordered by school year. The year number is
        ''' the leading digits of the year's name, taken from the enrolment's year or else the
        ''' class's year; for example, "11º ano" gives 11, and a name without digits gives 0. The
        ''' grade is the highest-phase exam cf for the subject, else the non-intercalar 3rd-term
        ''' grade. A repeated year keeps the latest non-empty grade.
        ''' </summary>
        Private Function NotaAno(ano As Integer) As String
            If _notasAno Is Nothing Then
                _notasAno = New Dictionary(Of Integer, String)
                For Each r As DataRow In Db.Q("SELECT coalesce(substring(n.designacao FROM '^[0-9]+')::int, 0) AS ano, " &
                                              "coalesce((SELECT p.cf FROM provaexame p WHERE p.fk_matricula = m.pk_matricula AND p.fk_disciplina = @d AND coalesce(p.cf, '') <> '' ORDER BY coalesce(p.fase, 1) DESC LIMIT 1), " &
                                              "(SELECT av.nota FROM avaliacaodisciplina av WHERE av.fk_matricula = m.pk_matricula AND av.fk_disciplina = @d AND av.periodo = 3 AND NOT coalesce(av.intercalar, false) LIMIT 1), '') AS nota " &
                                              "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) " &
                                              "WHERE m.fk_aluno = @a ORDER BY t.anolectivo", "a", PK_Aluno, "d", PK_Disciplina).Rows
                    Dim nota = Db.Str(r, "nota").Trim()
                    ' Empty grades never overwrite a grade already stored for that year.
                    If nota <> "" Then _notasAno(Db.I(r, "ano")) = nota
                Next
            End If
            ' A year with no stored grade yields "".
            Return If(_notasAno.ContainsKey(ano), _notasAno(ano), "")
        End Function
    End Class

End Namespace

Namespace InovarServices

    Partial Public Class IdsAlunoMatricula
        ''' <summary>True when the student is his own guardian.</summary>
        Public ReadOnly Property IsEncEduProprio As Boolean
            Get
                ' Returns EEProprio unchanged.
                Return EEProprio
            End Get
        End Property
    End Class

End Namespace
