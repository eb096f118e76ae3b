' Wraps InovarServices.RGPD_Helper to build and save audit logs of who viewed personal data,
' stamping each built log with the constant Modulo. Subject-specific overloads turn a pupil,
' parent, guardian, pupil list or enrolment into an RGPD_LOG_Entidade through the service and
' funnel into the BuildLog chain. That chain widens a single subject to a one-item list and
' missing details to an empty list before the final service call. GetEntidadeUtilizador describes
' the viewing user from session data. The Vistas constants name the screens recorded as vista.
Imports MembershipRolesProfiles.RGPD
Imports MembershipRolesProfiles
Imports InovarMais.Core.Shared
Imports InovarDal

Public Class RGPD_Helper

    ''' <summary>
    ''' Every BuildLog path here passes this value to the service, so all logs built by this class
    ''' carry the same module name.
    ''' </summary>
    Public Const Modulo As String = "InovarAlunos"

    ''' <summary>
    ''' Storage is left to the service; the log, or the batch in SaveRGPDLogs, is passed through
    ''' unchanged.
    ''' </summary>
    Public Shared Sub SaveRGPDLog(log As RGPD_Log)
        InovarServices.RGPD_Helper.SaveRGPDLog(log)
    End Sub

    Public Shared Sub SaveRGPDLogs(logs As List(Of RGPD_Log))
        InovarServices.RGPD_Helper.SaveRGPDLogs(logs)
    End Sub

    ''' <summary>
    ''' The tuple overload only raises a compiler warning, not an error. Both overloads hand the id
    ''' pairs straight to the service along with Modulo.
    ''' </summary>
    <Obsolete("Usar BuildLog_AlunoDadosMatriculas que recebe uma lista de InovarServices.IdsAlunoMatricula", False)>
    Public Shared Function BuildLog_AlunoDadosMatriculas(ip As String, vista As String, idAlunoIdMatricula As List(Of Tuple(Of Integer, Integer)),
                                                         entUtilizador As RGPD_LOG_Entidade) As RGPD_Log

        Return InovarServices.RGPD_Helper.BuildLog_AlunoDadosMatriculas(ip, Modulo, vista, entUtilizador,
                                                             idAlunoIdMatricula)
    End Function

    Public Shared Function BuildLog_AlunoDadosMatriculas(ip As String, vista As String, idAlunoIdMatricula As List(Of InovarServices.IdsAlunoMatricula),
                                                         entUtilizador As RGPD_LOG_Entidade) As RGPD_Log

        Return InovarServices.RGPD_Helper.BuildLog_AlunoDadosMatriculas(ip, Modulo, vista, entUtilizador,
                                                             idAlunoIdMatricula)
    End Function

    ''' <summary>
    ''' The service turns the pupil and enrolment pair into one subject entity, which then follows
    ''' the single-subject BuildLog path.
    ''' </summary>
    Public Shared Function BuildLog_AlunoDadosMatricula(ip As String, vista As String, idAluno As Integer, idMatricula As Integer,
                                                        entUtilizador As RGPD_LOG_Entidade) As RGPD_Log

        Return BuildLog(ip:=ip, vista:=vista,
                        titularDados:=InovarServices.RGPD_Helper.GetEntidadeFromAlunoMatricula(idAluno, idMatricula),
                        entUtilizador:=entUtilizador)

    End Function

    ''' <summary>
    ''' The vista literals in these three methods equal Vistas.AlunoEncEducacao, AlunoFiliacaoPai
    ''' and AlunoFiliacaoMae, so their logs share the screen names used with the constants.
    ''' </summary>
    Public Shared Function BuildLog_EncEdu(ip As String, dados As InovarServices.DALDTOs.DTOEncEducacao, bdOrigem As BdItem,
                                           entUtilizador As RGPD_LOG_Entidade) As RGPD_Log
        Return BuildLog(ip, "Aluno-Enc. Educacao", InovarServices.RGPD_Helper.BuildEntidadeFromEncEdu(dados, bdOrigem), entUtilizador)
    End Function

    Public Shared Function BuildLog_Pai(ip As String, aluno As DALIDENT.IdentAluno, entUtilizador As RGPD_LOG_Entidade) As RGPD_Log
        Return BuildLog(ip, "Aluno-Pai", InovarServices.RGPD_Helper.BuildEntidadeFromPai(aluno), entUtilizador)
    End Function

    Public Shared Function BuildLog_Mae(ip As String, aluno As DALIDENT.IdentAluno, entUtilizador As RGPD_LOG_Entidade) As RGPD_Log
        Return BuildLog(ip, "Aluno-Mãe", InovarServices.RGPD_Helper.BuildEntidadeFromMae(aluno), entUtilizador)
    End Function

    ''' <summary>
    ''' GetEntidadeUnicaFromAlunos returns one entity for the whole id list. A list of three pupils
    ''' therefore gives a log with a single subject, not three.
    ''' </summary>
    Public Shared Function BuildLog_Alunos(ip As String, vista As String, idsAlunos As List(Of Integer), entUtilizador As RGPD_LOG_Entidade) As RGPD_Log
        Return BuildLog(ip:=ip, vista:=vista, titularDados:=InovarServices.RGPD_Helper.GetEntidadeUnicaFromAlunos(idsAlunos), entUtilizador:=entUtilizador)
    End Function

    Public Shared Function BuildLog_Aluno(ip As String, vista As String, aluno As DALIDENT.IdentAluno, entUtilizador As RGPD_LOG_Entidade) As RGPD_Log
        Return BuildLog(ip, vista, InovarServices.RGPD_Helper.BuildEntidadeFromAluno(aluno), entUtilizador)
    End Function

    ''' <summary>
    ''' Example: BuildLog(ip, vista, ent, user) becomes a list holding only ent, then gets an empty
    ''' details list, and reaches the final overload.
    ''' </summary>
    Public Shared Function BuildLog(ip As String, vista As String, titularDados As RGPD_LOG_Entidade, entUtilizador As RGPD_LOG_Entidade) As RGPD_Log
        Return BuildLog(ip, vista, {titularDados}.ToList, entUtilizador)
    End Function

    Public Shared Function BuildLog(ip As String, vista As String, titularDados As RGPD_LOG_Entidade, detalhes As List(Of String), entUtilizador As RGPD_LOG_Entidade) As RGPD_Log
        Return BuildLog(ip, vista, {titularDados}.ToList, detalhes, entUtilizador)
    End Function

    Public Shared Function BuildLog(ip As String, vista As String, titularesDados As List(Of RGPD_LOG_Entidade), entUtilizador As RGPD_LOG_Entidade) As RGPD_Log
        Return BuildLog(ip, vista, titularesDados, New List(Of String), entUtilizador)
    End Function

    ''' <summary>
    ''' Marked obsolete with error set to True, so any call fails to compile. Unlike the other
    ''' overloads, it reads the user from the session itself instead of taking entUtilizador.
    ''' </summary>
    <Obsolete("É necessário indicar a entidade que consultou.", True)>
    Public Shared Function BuildLog(ip As String, vista As String, titularesDados As List(Of RGPD_LOG_Entidade), detalhes As List(Of String)) As RGPD_Log

        Dim entUtilizador = GetEntidadeUtilizador()
        Return InovarServices.RGPD_Helper.BuildLog(ip, Modulo, vista, entUtilizador, titularesDados, detalhes)

    End Function

    ''' <summary>
    ''' Every BuildLog chain ends here. The service takes module and user before the subjects and
    ''' details, an order different from this method's parameters.
    ''' </summary>
    Public Shared Function BuildLog(ip As String, vista As String, titularesDados As List(Of RGPD_LOG_Entidade), detalhes As List(Of String), entUtilizador As RGPD_LOG_Entidade) As RGPD_Log

        Return InovarServices.RGPD_Helper.BuildLog(ip, Modulo, vista, entUtilizador, titularesDados, detalhes)

    End Function

    ''' <summary>
    ''' Reads the user of the current session and delegates to the overload below.
    ''' </summary>
    Public Shared Function GetEntidadeUtilizador() As RGPD_LOG_Entidade
        Dim user = SessionHelper.GetFromSession.User
        Return GetEntidadeUtilizador(user)
    End Function

    Public Shared Function GetEntidadeUtilizador(sessionUser As SessionHelperUser) As RGPD_LOG_Entidade

        ' The session name is kept unless the membership service finds the user id and the name
        ' cache returns a non-blank full name.
        Dim nomeUtilizador As String = sessionUser.Nome
        Dim idUtilizador As Integer = sessionUser.ID
        ' Stays empty and is passed as-is to the entity constructor.
        Dim utilizador As String = ""

        Dim user = InovarServices.InovarMembership.GetUser(idUtilizador)
        If user IsNot Nothing Then
            Dim nome = UserNameCache.GetUserFullName(idUtilizador)
            If Not String.IsNullOrWhiteSpace(nome) Then
                nomeUtilizador = nome
            End If
        End If

        ' NIF e número de identificação, se o utilizador for um professor
        Dim nif As String = ""
        Dim entidade As String = ""

        ' NIF and ID number are filled only when IDProfessorInicioSessao is positive and a teacher
        ' is found for IDProfessor. Otherwise both stay empty strings.
        If sessionUser.IDProfessorInicioSessao > 0 Then
            Dim professor = InovarServices.EnsinoBasico.ProfessorService.GetProfessor(sessionUser.IDProfessor)
            If professor IsNot Nothing Then
                nif = professor.NumeroContribuinte
                entidade = professor.NumID
            End If
        End If

        ' The entity is typed as Utilizador and carries the membership id and session username
        ' next to the chosen name.
        Return New RGPD_LOG_Entidade(nomeUtilizador, nif, entidade, "", "", "", idUtilizador, sessionUser.Username, utilizador,
                                     RGPD_TipoEntidade.Utilizador)

    End Function

    ''' <summary>
    ''' Screen names passed as the vista argument, so logs from different callers use the same text
    ''' for the same screen.
    ''' </summary>
    Public Class Vistas

        Public Const AlunoIdentificacao As String = "Aluno-Identificação"
        Public Const AlunoContactos As String = "Aluno-Contactos"
        Public Const AlunoVacinas As String = "Aluno-Vacinas"
        Public Const AlunoFiliacaoPai As String = "Aluno-Pai"
        Public Const AlunoFiliacaoMae As String = "Aluno-Mãe"
        Public Const AlunoEncEducacao As String = "Aluno-Enc. Educacao"

        Public Const AlunoDocumentos As String = "Aluno-Documentos"

        Public Const AlunoMatricula_EnsinoEspecial As String = "Aluno-Matricula-SinalizaçõesEnsinoEspecial"
        Public Const AlunoMatricula_OutrasSinalizacoes As String = "Aluno-Matricula-OutrasSinalizações"
        Public Const AlunoMatricula_AutSaidaEscola As String = "Aluno-Matricula-AutorizaçãoSaídaEscola"
        Public Const AlunoMatricula_Observacoes As String = "Aluno-Matricula-Observacoes"
        Public Const AlunoMatricula_FichaTransporte As String = "Aluno-Matricula-Ficha de transporte"
        Public Const AlunoMatricula_ApoiosEconomicos As String = "Aluno-Matricula-ApoiosEconómicos"

    End Class

End Class
