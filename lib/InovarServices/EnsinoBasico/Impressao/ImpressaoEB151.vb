Imports InovarMais.Core.Shared

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>Data of the school transport pass request (EB151).</summary>
    Partial Public Class EB151

        ''' <summary>What the request prints of a pupil and his enrolment.</summary>
        Partial Public Class Dados
            Public Property Nome As String = ""
            Public Property TipoDocIdent As String = ""
            Public Property DocIdent As String = ""
            ''' <summary>
            ''' Left at the default Date when the pupil is not found; otherwise it is read through
            ''' Db.D.
            ''' </summary>
            Public Property Nascimento As Date
            Public Property Morada As String = ""
            Public Property Freguesia As String = ""
            Public Property Concelho As String = ""
            Public Property CP4 As String = ""
            Public Property CP3 As String = ""
            Public Property CPLocalidade As String = ""
            ''' <summary>The pupil's school year ("5.º ano").</summary>
            Public Property Ano As String = ""
            Public Property Curso As String = ""
            ''' <summary>
            ''' Read from financiadapoph. A null counts as false for a regular class and as true for
            ''' a professional one.
            ''' </summary>
            Public Property TurmaFinanciada As Boolean
            Public Property ASE_EscalaoA As Boolean
            Public Property ASE_EscalaoB As Boolean
            ''' <summary>True when the pupil has no school social support step, so the support boxes stay blank.</summary>
            Public Property NaoPreencherASE As Boolean
        End Class

        Partial Public Class Service

            ''' <summary>
            ''' Gives the schema prefix put before matricula and turma, so the same queries read the
            ''' professional tables when app is Profissional.
            ''' </summary>
            Private Shared Function Esquema(app As AppItem) As String
                Return If(app = AppItem.Profissional, "profissional.", "")
            End Function

            ''' <summary>
            ''' The enrolments (key) of the pupils given (value) in the class given, or, when the class
            ''' is 0, in the school year given (the latest enrolment of each pupil).
            ''' </summary>
            Public Shared Function GetIdsMatriculas(idsAlunos As List(Of Integer), idTurma As Integer, anoLectivo As Integer, app As AppItem) As Dictionary(Of Integer, Integer)
                Dim e = Esquema(app)
                ' DISTINCT ON (m.fk_aluno) with ORDER BY m.fk_aluno, m.pk_matricula DESC keeps
                ' only the highest enrolment id per pupil. The class filter applies when idTurma
                ' <> 0, and the school-year filter when it is 0. Pupils with no matching enrolment
                ' are absent from the result.
                Dim dt = Db.Q("SELECT DISTINCT ON (m.fk_aluno) m.pk_matricula, m.fk_aluno FROM " & e & "matricula m JOIN " & e & "turma t ON t.pk_turma = m.fk_turma " &
                              "WHERE m.fk_aluno = ANY(@a) AND ((@t <> 0 AND m.fk_turma = @t) OR (@t = 0 AND t.anolectivo = @l)) ORDER BY m.fk_aluno, m.pk_matricula DESC",
                              "a", Db.Arr(idsAlunos), "t", idTurma, "l", anoLectivo)
                ' Keyed by enrolment and valued by pupil. Each pupil gives at most one row, so the
                ' keys never repeat.
                Return dt.Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_matricula"), Function(r) Db.I(r, "fk_aluno"))
            End Function

            ''' <summary>The pupil's identification, address, year, course and school social support step (escalão A = 1, B = 2) of the enrolment.</summary>
            Public Shared Function GetDados(app As AppItem, idAluno As Integer, idMatricula As Integer, idTurma As Integer, anoLectivo As Integer) As Dados
                Dim e = Esquema(app)
                Dim d As New Dados
                ' The document number is the first non-empty of BI, cédula, passport and other
                ' document; nullif skips empty strings. The concelho is found from the first four
                ' characters of the freguesia's code.
                Dim dt = Db.Q("SELECT coalesce(a.nome, '') AS nome, coalesce(ti.designacao, '') AS tipodoc, coalesce(nullif(a.bi::varchar, ''), nullif(a.cedula, ''), nullif(a.passaporte, ''), a.outrodocident, '') AS doc, " &
                              "a.nascimento, coalesce(a.residencia, '') AS morada, coalesce(cp.cp4, '') AS cp4, coalesce(cp.cp3, '') AS cp3, coalesce(cp.localidade, '') AS localidade, " &
                              "coalesce(fr.freguesia, '') AS freguesia, coalesce(co.concelho, '') AS concelho " &
                              "FROM identaluno a LEFT JOIN z_tipoidentificacao ti ON ti.pk_z_tipoidentificacao = a.id_tipodocident " &
                              "LEFT JOIN codigopostal cp ON cp.pk_codigopostal = a.id_codigo_postal " &
                              "LEFT JOIN freguesias_misi fr ON fr.pk_freguesias_misi = a.id_freguesia_residencia " &
                              "LEFT JOIN concelhos_misi co ON co.codigo = left(fr.codigo, 4) WHERE a.pk_identaluno = @a", "a", idAluno)
                ' An unknown pupil leaves every identification and address field as "".
                If dt.Rows.Count > 0 Then
                    Dim r = dt.Rows(0)
                    d.Nome = Db.Str(r, "nome")
                    d.TipoDocIdent = Db.Str(r, "tipodoc")
                    d.DocIdent = Db.Str(r, "doc")
                    d.Nascimento = Db.D(r, "nascimento")
                    d.Morada = Db.Str(r, "morada")
                    d.Freguesia = Db.Str(r, "freguesia")
                    d.Concelho = Db.Str(r, "concelho")
                    d.CP4 = Db.Str(r, "cp4")
                    d.CP3 = Db.Str(r, "cp3")
                    d.CPLocalidade = Db.Str(r, "localidade")
                End If
                ' When the enrolment has no class, the idTurma passed in is used.
                Dim m = Db.Q("SELECT coalesce(m.escalaoase, 0) AS escalaoase, coalesce(m.fk_turma, @t) AS fk_turma FROM " & e & "matricula m WHERE m.pk_matricula = @m", "m", idMatricula, "t", idTurma)
                Dim pkTurma = idTurma
                If m.Rows.Count > 0 Then
                    Dim escalao = Db.I(m.Rows(0), "escalaoase")
                    d.ASE_EscalaoA = escalao = 1
                    d.ASE_EscalaoB = escalao = 2
                    ' Any step other than 1 or 2 (0 included) leaves both boxes false and asks for
                    ' them to stay blank.
                    d.NaoPreencherASE = escalao <> 1 AndAlso escalao <> 2
                    pkTurma = Db.I(m.Rows(0), "fk_turma")
                Else
                    ' Without the enrolment, the class stays idTurma and the support boxes are
                    ' left blank.
                    d.NaoPreencherASE = True
                End If
                ' Reads the unprefixed turma table; its result is used only outside the
                ' professional app.
                Dim t = Db.Q("SELECT coalesce(nullif(n.nomeextensoparaturma, ''), n.designacao, '') AS ano, coalesce(c.nome, '') AS curso, coalesce(t.financiadapoph, false) AS financiada " &
                             "FROM turma t LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano LEFT JOIN curso c ON c.pk_curso = t.fk_curso WHERE t.pk_turma = @t", "t", pkTurma)
                If app <> AppItem.Profissional AndAlso t.Rows.Count > 0 Then
                    d.Ano = Db.Str(t.Rows(0), "ano")
                    d.Curso = Db.Str(t.Rows(0), "curso")
                    d.TurmaFinanciada = Db.B(t.Rows(0), "financiada")
                ElseIf app = AppItem.Profissional Then
                    ' For professional classes the year is the number fk_ano, so 10 becomes "10.º
                    ' ano", and Curso stays "".
                    Dim tp = Db.Q("SELECT coalesce(t.fk_ano, 0) AS ano, coalesce(t.financiadapoph, true) AS financiada FROM profissional.turma t WHERE t.pk_turma = @t", "t", pkTurma)
                    If tp.Rows.Count > 0 Then
                        d.Ano = Db.I(tp.Rows(0), "ano") & ".º ano"
                        d.TurmaFinanciada = Db.B(tp.Rows(0), "financiada")
                    End If
                End If
                Return d
            End Function

        End Class

    End Class

End Namespace
