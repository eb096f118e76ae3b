Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs
Imports MembershipRolesProfiles.RGPD

Namespace InovarServices

    ''' <summary>
    ''' Builds and saves the logs of the consultations of personal data (RGPD): who consulted,
    ''' whose data (students, parents, guardians, teachers, read from their tables) and which fields.
    ''' </summary>
    Partial Public NotInheritable Class RGPD_Helper

        ''' <summary>
        ''' Private, so no instance is ever made; every member shown here is Shared.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>The kinds of records whose fields a log names.</summary>
        Public Enum TipoEntidadeRGPD
            ''' <summary>
            ''' Members take implicit values from 0 upward in declaration order, so inserting or
            ''' reordering one changes the number of every member after it.
            ''' </summary>
            Aluno
            Alunos
            Matriculas
            EncarregadoEducacao
            Pai
            Mae
            Docente
            Ident
            Matricula
            Financeiro
            EE
            EEProprio
            EENaoProprio
            EEAluno
            EncarregadosEducacao
            FichaSaude
            DadosCriticos
            DadosMobilidade
            DadosAgregados
            DadosAseNee
            DP_SAS_Matriculas
            JP
            ORG
            ASE_NEE
            Dados_Pessoais
            Dados_NEE
            Contactos
            DadosPessoaisAluno
            EncEducacao
            Encarregado_de_Educacao
            Outra_Entidade_Encarregado_de_Educacao
            Outra_Entidade_Mae
            Outra_Entidade_Pai
            Utilizador
        End Enum

        ''' <summary>
        ''' Shared column list for the student reads; the trailing space lets callers append a WHERE
        ''' clause directly.
        ''' </summary>
        Private Const SelectAluno As String =
            "SELECT pk_identaluno, nome, nfiscal, numeroprocesso, email, telemovel, residencia, pai, mae, nfiscalpai, nfiscalmae, " &
            "email_pai, email_mae, telemovel_pai, telemovel_mae, moradapai, moradamae FROM identaluno "

        ''' <summary>
        ''' Turns a numeric column into log text with 0 written as an empty string, so a tax or
        ''' process number of 0 shows blank rather than "0".
        ''' </summary>
        Private Shared Function NumeroOuVazio(r As DataRow, col As String) As String
            Dim n = Db.I(r, col)
            Return If(n = 0, "", n.ToString())
        End Function

        ''' <summary>
        ''' Maps one SelectAluno row to a student data subject: nfiscal is the tax number,
        ''' numeroprocesso the identification, residencia the address and the primary key the id;
        ''' the two trailing strings stay empty.
        ''' </summary>
        Private Shared Function EntidadeAluno(r As DataRow) As RGPD_LOG_Entidade
            Return New RGPD_LOG_Entidade(Db.Str(r, "nome"), NumeroOuVazio(r, "nfiscal"), NumeroOuVazio(r, "numeroprocesso"), Db.Str(r, "email"),
                                         Db.Str(r, "telemovel"), Db.Str(r, "residencia"), Db.I(r, "pk_identaluno"), "", "", RGPD_TipoEntidade.Aluno)
        End Function

        ''' <summary>
        ''' A Nothing log is skipped instead of raising an error.
        ''' </summary>
        Public Shared Sub SaveRGPDLog(log As RGPD_Log)
            If log IsNot Nothing Then log.Save()
        End Sub

        ''' <summary>
        ''' Saves the whole list in one call on the caller's thread, unlike SaveRGPDLogsAsParallel.
        ''' </summary>
        Public Shared Sub SaveRGPDLogs(logs As List(Of RGPD_Log))
            RGPD_Log.Save(logs)
        End Sub

        ''' <summary>Saves the logs on a worker thread, so the print does not wait for them.</summary>
        Public Shared Sub SaveRGPDLogsAsParallel(logs As List(Of RGPD_Log))
            ' With a Nothing or empty list, no task is started.
            If logs Is Nothing OrElse logs.Count = 0 Then Return
            ' Snapshot of the list, so the caller may clear or reuse its own list after this
            ' returns without changing what the worker saves.
            Dim copia = logs.ToList()
            ' The task is neither awaited nor returned, so the caller never learns whether the
            ' save finished.
            Task.Run(Sub()
                         Try
                             RGPD_Log.Save(copia)
                         Catch ex As Exception
                             ' A failure is only traced and never rethrown, because no caller is
                             ' waiting on the task.
                             Trace.TraceError("RGPD log not saved: " & ex.Message)
                         End Try
                     End Sub)
        End Sub

        ''' <summary>
        ''' Nothing lists become empty ones and Nothing data subjects are dropped, so RGPD_Log
        ''' always receives non-null lists.
        ''' </summary>
        Public Shared Function BuildLog(ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade,
                                        titularesDados As List(Of RGPD_LOG_Entidade), detalhes As List(Of String)) As RGPD_Log
            Return New RGPD_Log(ip, modulo, vista, entUtilizador,
                                If(titularesDados, New List(Of RGPD_LOG_Entidade)).Where(Function(t) t IsNot Nothing).ToList(),
                                If(detalhes, New List(Of String)))
        End Function

        ''' <summary>One log for the students of the pairs (student, enrolment) given.</summary>
        Public Shared Function BuildLog_AlunoDadosMatriculas(ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade,
                                                             idAlunoIdMatricula As List(Of Tuple(Of Integer, Integer))) As RGPD_Log
            ' Converts each tuple to IdsAlunoMatricula (Item1 the student, Item2 the enrolment)
            ' and delegates to the overload below.
            Return BuildLog_AlunoDadosMatriculas(ip, modulo, vista, entUtilizador,
                                                 If(idAlunoIdMatricula, New List(Of Tuple(Of Integer, Integer))).Select(Function(t) New IdsAlunoMatricula(t.Item1, t.Item2)).ToList())
        End Function

        Public Shared Function BuildLog_AlunoDadosMatriculas(ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade,
                                                             idAlunoIdMatricula As List(Of IdsAlunoMatricula)) As RGPD_Log
            Dim pares = If(idAlunoIdMatricula, New List(Of IdsAlunoMatricula))
            ' Makes one database read per pair through GetEntidadeFromAlunoMatricula; a student
            ' listed with two enrolments yields two data subjects.
            Dim titulares = pares.Select(Function(p) GetEntidadeFromAlunoMatricula(p.IdAluno, p.IdMatricula)).Where(Function(e) e IsNot Nothing).ToList()
            ' No field names are recorded in the details of this log.
            Return BuildLog(ip, modulo, vista, entUtilizador, titulares, New List(Of String))
        End Function

        ''' <summary>The student, with the enrolment named in its identification.</summary>
        Public Shared Function GetEntidadeFromAlunoMatricula(idAluno As Integer, idMatricula As Integer) As RGPD_LOG_Entidade
            ' The key is passed as a parameter, and only the first row is read.
            Dim dt = Db.Q(SelectAluno & "WHERE pk_identaluno = @a", "a", idAluno)
            Dim ent As RGPD_LOG_Entidade
            ' An unknown key still yields a data subject that is blank except for its id, so the
            ' consultation is logged even when the student row is missing.
            If dt.Rows.Count = 0 Then
                ent = New RGPD_LOG_Entidade("", "", "", "", "", "", idAluno, "", "", RGPD_TipoEntidade.Aluno)
            Else
                ent = EntidadeAluno(dt.Rows(0))
            End If
            ' Example: identification "1234" with enrolment 56 gives "1234 (matrícula 56)", while
            ' an empty identification gives "(matrícula 56)" after Trim. An enrolment of 0 or less
            ' leaves the identification unchanged.
            If idMatricula > 0 Then
                ent.Identificacao = String.Format("{0} (matrícula {1})", ent.Identificacao, idMatricula).Trim()
            End If
            Return ent
        End Function

        ''' <summary>The students given, one data subject each.</summary>
        Public Shared Function GetEntidadeFromAlunos(idsAlunos As List(Of Integer)) As List(Of RGPD_LOG_Entidade)
            ' Returns one entry per student row found, ordered by name. A key with no row adds
            ' nothing, and a key given twice still matches its row only once.
            Return Db.Q(SelectAluno & "WHERE pk_identaluno = ANY(@ids) ORDER BY nome", "ids", Db.Arr(idsAlunos)).Rows.Cast(Of DataRow)().Select(AddressOf EntidadeAluno).ToList()
        End Function

        ''' <summary>The students given, as one data subject: names, tax numbers and process numbers joined.</summary>
        Public Shared Function GetEntidadeUnicaFromAlunos(idsAlunos As List(Of Integer)) As RGPD_LOG_Entidade
            ' Uses the name-ordered rows of GetEntidadeFromAlunos, so every joined field lists the
            ' students in the same order.
            Dim rows = GetEntidadeFromAlunos(idsAlunos)
            ' Joins one field of every student with "; " and skips empty values. Example: tax
            ' numbers "111" and "" give "111".
            Dim junta = Function(f As Func(Of RGPD_LOG_Entidade, String)) String.Join("; ", rows.Select(f).Where(Function(x) Not String.IsNullOrEmpty(x)))
            ' The id is set only when exactly one key was given; several students share id 0.
            Return New RGPD_LOG_Entidade(junta(Function(e) e.Nome), junta(Function(e) e.Nif), junta(Function(e) e.Identificacao), junta(Function(e) e.Email),
                                         junta(Function(e) e.Telefone), junta(Function(e) e.Morada), If(idsAlunos.Count = 1, idsAlunos(0), 0), "", "", RGPD_TipoEntidade.Aluno)
        End Function

        Public Shared Function BuildEntidadeFromAluno(aluno As InovarDal.DALIDENT.IdentAluno) As RGPD_LOG_Entidade
            ' Applies the same rule as NumeroOuVazio to an already loaded record: a tax or process
            ' number of 0 becomes empty.
            Return New RGPD_LOG_Entidade(aluno.Nome, If(aluno.NFiscal = 0, "", aluno.NFiscal.ToString()), If(aluno.NumeroProcesso = 0, "", aluno.NumeroProcesso.ToString()),
                                         aluno.Email, aluno.Telemovel, aluno.Residencia, aluno.Pk_IdentAluno, "", "", RGPD_TipoEntidade.Aluno)
        End Function

        Public Shared Function BuildEntidadeFromPai(aluno As InovarDal.DALIDENT.IdentAluno) As RGPD_LOG_Entidade
            ' The father has no identification and takes the student's key as his id, so father
            ' and student of one pupil share an id and differ only by type.
            Return New RGPD_LOG_Entidade(aluno.Pai, If(aluno.NFiscalPAI = 0, "", aluno.NFiscalPAI.ToString()), "", aluno.Email_Pai, aluno.Telemovel_Pai,
                                         aluno.MoradaPai, aluno.Pk_IdentAluno, "", "", RGPD_TipoEntidade.Pai)
        End Function

        Public Shared Function BuildEntidadeFromMae(aluno As InovarDal.DALIDENT.IdentAluno) As RGPD_LOG_Entidade
            ' The mother follows the same layout as the father, with her own columns and type Mae.
            Return New RGPD_LOG_Entidade(aluno.Mae, If(aluno.NFiscalMAE = 0, "", aluno.NFiscalMAE.ToString()), "", aluno.Email_Mae, aluno.Telemovel_Mae,
                                         aluno.MoradaMae, aluno.Pk_IdentAluno, "", "", RGPD_TipoEntidade.Mae)
        End Function

        ''' <summary>The guardian; the database it came from is written in the identification.</summary>
        Public Shared Function BuildEntidadeFromEncEdu(dados As DTOEncEducacao, bdOrigem As BdItem) As RGPD_LOG_Entidade
            ' Nothing in gives Nothing out, and GetEntidadesFromEncEdus drops those results.
            If dados Is Nothing Then Return Nothing
            ' The text of the source database fills the identification slot. The mobile number is
            ' preferred, and the landline is used only when the mobile is Nothing or empty.
            Return New RGPD_LOG_Entidade(dados.Nome, If(dados.NIF = 0, "", dados.NIF.ToString()), bdOrigem.ToString(), dados.Email, If(String.IsNullOrEmpty(dados.Telemovel), dados.Telefone, dados.Telemovel),
                                         dados.Residencia, dados.PK_EncarregadoEducacao, "", "", RGPD_TipoEntidade.EncarregadoEducacao)
        End Function

        Public Shared Function GetEntidadesFromEncEdus(encEdus As List(Of DTOEncEducacao), bdOrigem As BdItem) As List(Of RGPD_LOG_Entidade)
            ' A Nothing list gives an empty result.
            Return If(encEdus, New List(Of DTOEncEducacao)).Select(Function(e) BuildEntidadeFromEncEdu(e, bdOrigem)).Where(Function(e) e IsNot Nothing).ToList()
        End Function

        ''' <summary>The guardians of the keys given, read from table encarregadoeducacao.</summary>
        Public Shared Function GetEntidadesFromEncEdus(idsEncEdu As List(Of Integer)) As List(Of RGPD_LOG_Entidade)
            ' Uses the same mobile-then-landline choice as BuildEntidadeFromEncEdu. This query has
            ' no ORDER BY, so the order of the result is not fixed.
            Return Db.Q("SELECT pk_encarregadoeducacao, nome, nif, email, telefone, telemovel, residencia FROM encarregadoeducacao WHERE pk_encarregadoeducacao = ANY(@ids)",
                        "ids", Db.Arr(idsEncEdu)).Rows.Cast(Of DataRow)().Select(
                Function(r) New RGPD_LOG_Entidade(Db.Str(r, "nome"), Db.Str(r, "nif"), "", Db.Str(r, "email"),
                                                  If(Db.Str(r, "telemovel") = "", Db.Str(r, "telefone"), Db.Str(r, "telemovel")), Db.Str(r, "residencia"),
                                                  Db.I(r, "pk_encarregadoeducacao"), "", "", RGPD_TipoEntidade.EncarregadoEducacao)).ToList()
        End Function

        ''' <summary>The teachers of the keys given, read from table professor.</summary>
        Public Shared Function GetEntidadeFromDocentes(idsDocentes As List(Of Integer)) As List(Of RGPD_LOG_Entidade)
            ' Teachers come ordered by name, with numerocontribuinte in the tax-number slot and
            ' numid as the identification; the contact fields are left empty.
            Return Db.Q("SELECT pk_professor, nome, numerocontribuinte, numid FROM professor WHERE pk_professor = ANY(@ids) ORDER BY nome",
                        "ids", Db.Arr(idsDocentes)).Rows.Cast(Of DataRow)().Select(
                Function(r) New RGPD_LOG_Entidade(Db.Str(r, "nome"), Db.Str(r, "numerocontribuinte"), Db.Str(r, "numid"), "", "", "",
                                                  Db.I(r, "pk_professor"), "", "", RGPD_TipoEntidade.Docente)).ToList()
        End Function

    End Class

End Namespace
