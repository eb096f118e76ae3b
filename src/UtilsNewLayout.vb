' Shared helpers used by several screens, most of them static functions that read the current user
' and school year through SessionHelper and the school and its configuration through
' ApplicationHelper. CriarNovoAno saves a school year and can then call ActivarAno, which changes
' the session's year and reloads the year variables, so the session follows the new year. Checks
' on summaries (sumários) and absences (faltas) let administrators through, get an allowed time
' window from HorariosService, and test either the current time or the record's date against it.
' Checks on evaluation blocking read the class's ConfigTurmaAvaliacao and use the session's period
' when no period from 1 to 3 is given. The rest are message texts, lookup tables and small string,
' date and file helpers.
Imports InovarDal.DataStructRegular
Imports InovarMais.Core.Shared
Imports StringExt = InovarMais.Core.Extensions.StringExt
Imports DateTimeExt = InovarMais.Core.Extensions.DateTimeExt
Imports Caching = InovarMais.Core.Caching
Imports SQL = InovarMais.Core.SQL
Imports System.Runtime.CompilerServices
Imports Culture = InovarServices.Culture
Imports GLOBAL_ = InovarServices.GLOBAL_
Imports Membership = InovarServices.InovarMembership
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core
Imports InovarDal.DALENSINOBASICO
Imports UI = InovarMais.Core.UI
Imports InovarDal
Imports Extensions = InovarMais.Core.Extensions
Imports System.Linq

''' <summary>
''' Para métodos que são usados em mais do que um formulário e que poderão
''' ser usados por outros developers.
''' </summary>
''' <remarks></remarks>
Public Class UtilsNewLayout


    ''' <summary>
    ''' Builds a display name with an optional suffix in parentheses. The situation is added when it
    ''' is not blank, and the adult marker is added when idade is 18 or more. For example, nome "N",
    ''' situacao "S" and idade 18 give "N (S | ≥ 18 anos)", while a blank situation and idade 17
    ''' give just "N". With only one of the two parts present there is no separator, so situacao "S"
    ''' with idade 10 gives "N (S)".
    ''' </summary>
    Public Shared Function FormatNomeSituacaoIdade(nome As String, situacao As String, idade As Integer) As String
        Dim alIdadeSituacao As List(Of String) = New List(Of String)

        If Not String.IsNullOrWhiteSpace(situacao) Then
            alIdadeSituacao.Add(situacao)
        End If

        If idade >= 18 Then
            alIdadeSituacao.Add("≥ 18 anos")
        End If

        If Not (alIdadeSituacao.Any) Then
            Return nome
        Else
            Return nome & " (" & String.Join(" | ", alIdadeSituacao) & ")"
        End If
    End Function
    ''' <summary>
    ''' Returns fixed help text that tells the user where to set the e-mail signature. The two
    ''' sentences are joined with Environment.NewLine, so the message shows on two lines.
    ''' </summary>
    Public Shared Function GetMensagemConfigAssinaturaEmail() As String
        Return "Para definir a assinatura, clicar no ícone ""Dados do utilizador"" que se encontra no topo esquerdo " & Environment.NewLine &
               "do cabeçalho da aplicação e, de seguida, no botão ""Configurar assinatura""."
    End Function

    ''' <summary>
    ''' Delega em Util.EmailValido.
    ''' Verifica através de Regex se endereço de email é válido
    ''' </summary>
    ''' <param name="email"></param>
    ''' <returns></returns>
    Public Shared Function EmailValido(email As String) As Boolean
        ' Creates a new UtilService for each call and returns its result, so no validator state is
        ' kept between calls.
        Return New GLOBAL_.UtilService().EmailValido(email)
    End Function

    ''' <summary>
    ''' Creates the given school year for the current school and returns True if the year already
    ''' exists. In that case it returns straight away, without saving, without recovering moments
    ''' and without activating, even when activar is True. The saved record carries the school ID,
    ''' the year, its label from Culture.GetSchoolYear and otherwise empty or False settings. The
    ''' session user's name and the caller's ip are recorded with it. The function returns True on
    ''' every path that completes.
    ''' </summary>
    Public Shared Function CriarNovoAno(novoAno As Integer, activar As Boolean, ip As String) As Boolean
        Dim anoLectivoDict As New AnoLectivoService()

        ' The check for an existing year must come first, because a second save of the same year
        ' would otherwise run the moment recovery and activation steps again.
        If anoLectivoDict.DaPKAnoLectivoAno(ApplicationHelper.GetFromApplication.Escola.ID, novoAno) > 0 Then
            Return True
        End If

        Dim escID = ApplicationHelper.GetFromApplication.Escola.ID
        anoLectivoDict.GravaDadosAnoLectivo(
            New InovarServices.DALDTOs.DTOAnoLectivo(escID, novoAno, Culture.GetSchoolYear(novoAno), 1,
                                                     "", "", "", "", "", "", False, False,
                                                     False, False, False, False, False, False,
                                                     False, "", "", "", False, False),
            SessionHelper.GetFromSession.User.Nome, ip)

        ' Schools that do not use semesters for this year get their configurable evaluation
        ' moments recovered right after the year is saved, so the year has moments before it is
        ' activated.
        If Not Vars.SingularCases.EscolaUsaSemestres(novoAno) Then
            PeriodosConfiguraveis.PeriodosLetivosConfiguraveisService.RecuperaMomentos(novoAno)
        End If

        ' Activation is always persisted here (local = False), so the database and the session
        ' both move to the new year.
        If activar Then ActivarAno(novoAno, ip, False)

        Return True
    End Function

    ''' <summary>
    ''' Same steps as the overload above, except that the year comes from the service's next
    ''' available year for the school. There is no existence check, so the save always runs.
    ''' </summary>
    Public Shared Function CriarNovoAno(activar As Boolean, ip As String) As Boolean
        Dim anoLectivoDict As New AnoLectivoService()
        Dim escID = ApplicationHelper.GetFromApplication.Escola.ID

        Dim novoAno = anoLectivoDict.DaProximoAnoLectivoDisponivel(escID)

        anoLectivoDict.GravaDadosAnoLectivo(
            New InovarServices.DALDTOs.DTOAnoLectivo(escID, novoAno, Culture.GetSchoolYear(novoAno), 1,
                                                     "", "", "", "", "", "", False, False,
                                                     False, False, False, False, False, False,
                                                     False, "", "", "", False, False),
            SessionHelper.GetFromSession.User.Nome, ip)

        If Not Vars.SingularCases.EscolaUsaSemestres(novoAno) Then
            PeriodosConfiguraveis.PeriodosLetivosConfiguraveisService.RecuperaMomentos(novoAno)
        End If

        If activar Then ActivarAno(novoAno, ip, False)

        Return True
    End Function

    ''' <summary>
    ''' Makes a school year current. With local = True, only the session changes: its ID is looked
    ''' up from the school and year, and Inteiro is set, with nothing written. Otherwise the service
    ''' records the activation with the user name and ip. Either way the session year variables are
    ''' reloaded afterwards.
    ''' </summary>
    Public Shared Sub ActivarAno(ano As Integer, ip As String, Optional local As Boolean = False)
        Dim anoLectivoDict As New AnoLectivoService()
        Dim currSession = SessionHelper.GetFromSession()
        Dim currApp = ApplicationHelper.GetFromApplication()

        If local Then
            ' DaPKAnoLectivoAno returns the key for the school and year. CriarNovoAno treats a
            ' value above 0 as an existing year, so a year that does not exist leaves the session
            ' with whatever non-positive value the service gives.
            currSession.AnoLectivo.ID = anoLectivoDict.DaPKAnoLectivoAno(currApp.Escola.ID, ano)
            currSession.AnoLectivo.Inteiro = ano
        Else
            ' The session ID is zeroed before the persisted activation and before
            ' CarregaAnoLectivo reloads the year. The user argument is the user name.
            currSession.AnoLectivo.ID = 0
            anoLectivoDict.ActivarAnoLectivo(currApp.Escola.ID, ano, currSession.User.Nome, ip)
        End If

        ' The reload has to come after the ID or the activation is set, because it rebuilds the
        ' session year data from that state. Skipping it would leave dates and periods from the
        ' previous year in the session.
        Vars.Variaveis.CarregaAnoLectivo()

        ' The professional-course year data is loaded only when the school's configuration has
        ' TemProfissional set, so schools without it skip that second load.
        If ApplicationHelper.GetFromApplication.Config.TemProfissional Then
            Vars.Variaveis.CarregaAnoLectivoProfissional()
        End If
    End Sub

    Public Shared Function ConstroiVersaoDoPrograma(major As Integer, minor As Integer, splitChar As String) As String
        ' Joins major and minor with splitChar and pads minor to at least three digits. For
        ' example, 3, 7 and "." give "3.007", and 12 and 45 with "." give "12.045". PadLeft never
        ' cuts, so a minor of 1234 stays "1234".
        Return major & splitChar & minor.ToString().PadLeft(3, "0")
    End Function

    ''' <summary>
    ''' Returns replace as a whole when value contains any of the items in find. The items are
    ''' checked in order and the first match ends the search. Otherwise value comes back unchanged,
    ''' and Nothing becomes "". No part of value is substituted; the result is either the original
    ''' or the replacement.
    ''' </summary>
    Public Shared Function ReplaceString(value As String, find As IEnumerable, replace As String) As String
        If value Is Nothing Then
            Return ""
        End If

        ' Each element of find is converted to String by the For Each variable type, so find is
        ' expected to hold strings.
        For Each linha As String In find
            If value.Contains(linha) Then
                Return replace
            End If
        Next
        Return value
    End Function
    Public Shared Function DaMinorVersion(MinorV As String) As String

        ' Trims the text and then left-pads it with zeros to three characters, so " 7 " becomes
        ' "007" and "45" becomes "045". This matches the minor format built by
        ' ConstroiVersaoDoPrograma. Text longer than three characters is kept as it is.
        Return Trim(MinorV).PadLeft(3, "0")
    End Function

    Public Shared Function IsCellPhoneNumber(num As String) As Boolean
        ' Calls the shared UtilService check directly. Unlike EmailValido, no service instance is
        ' created.
        Return GLOBAL_.UtilService.IsCellPhoneNumber(num)
    End Function

    Public Shared Function GetLocalidadeEscola() As String
        Dim currApp = ApplicationHelper.GetFromApplication
        ' In VB, comparing a string with "" is also True when the string is Nothing. So a missing
        ' LocalidadeImpressao falls back to Freguesia in the same way as an empty one.
        If currApp.Escola.LocalidadeImpressao <> "" Then
            Return currApp.Escola.LocalidadeImpressao
        Else
            Return currApp.Escola.Freguesia
        End If

    End Function


    Public Shared Sub DeleteUser(pkUtilizador)
        UserNameCache.RemoveItem(pkUtilizador)
        Membership.DeleteUser(pkUtilizador)

        Dim serv As New DocenteService()
        serv.ApagaLigacaoPeloUtilizadorOuProfessor(0, pkUtilizador)
        SQL.X(InovarMais.Core.Shared.BdItem.Dl54_, "delete NomesUtilizadores where FK_Utilizador = @pkUtilizador",
            SQL.Parameter("pkUtilizador", pkUtilizador))
    End Sub


    ''' <summary>
    ''' É null ? Não é uma string ? Então não é uma string !
    ''' A string tem conteúdo ? Sim, é uma string rija !
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    Public Shared Function IsString(value As Object) As Boolean

        'A instrução "is Nothing" é mágica...

        If value Is Nothing OrElse value Is DBNull.Value Then
            ' Both Nothing and DBNull.Value give False, so values read from a DataRow with no
            ' value count as "not a string". Any String, including "", gives True, because the
            ' check is by type only and content is not looked at.
            Return False

        ElseIf TypeOf value Is String Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Determinar se uma data está contida num período
    ''' </summary>
    ''' <param name="data">data a verificar</param>
    ''' <param name="dataMinima"></param>
    ''' <param name="dataMaxima"></param>
    ''' <returns></returns>
    Public Shared Function DataEntreLimites(data As Date, dataMinima As Date, dataMaxima As Date) As Boolean
        ' Only the date parts are compared, and both limits are inclusive. For example, a value
        ' late in the evening on the same day as dataMaxima, where dataMaxima is midnight, still
        ' counts as inside. A value on the day before dataMinima does not.
        Return data.Date >= dataMinima.Date AndAlso data.Date <= dataMaxima.Date
    End Function

    ''' <summary>
    ''' Retorna uma lista com as 6 datas limite dos 3 períodos do ano letivo.
    ''' A ordem é: inicio1p, fim1p, inicio2p, fim2p, inicio3p, fim3p
    ''' </summary>
    Public Shared Function DaListaDatasPeriodos() As List(Of Date)
        ' Reads the six global period limits of the session's school year. They come in the fixed
        ' order start and end of periods 1, 2 and 3. Callers read them by index 0 to 5, so
        ' changing the order would shift every caller's meaning.
        Dim result As New List(Of Date)
        With SessionHelper.GetFromSession.AnoLectivo
            result.Add(.Inicio1PGlobal)
            result.Add(.Fim1PGlobal)
            result.Add(.Inicio2PGlobal)
            result.Add(.Fim2PGlobal)
            result.Add(.Inicio3PGlobal)
            result.Add(.Fim3PGlobal)
        End With
        Return result
    End Function

    ''' <summary>
    ''' Retorna uma lista com as 6 datas limite dos 3 períodos de uma turma.
    ''' A ordem é: inicio1p, fim1p, inicio2p, fim2p, inicio3p, fim3p
    ''' </summary>
    Public Shared Function DaListaDatasPeriodos(idTurma As Integer) As List(Of Date)

        ' Same index layout as the global version, but with the per-class dates stored in the
        ' class's ConfigTurmaAvaliacao data. This lets a class have period limits that differ from
        ' the school's.
        Dim result As New List(Of Date)
        Dim Datas = (New DadosExtraTurmaService).Get(Of ConfigTurmaAvaliacao)(idTurma)
        result.Add(Datas.Inicio1P)
        result.Add(Datas.Fim1P)
        result.Add(Datas.Inicio2P)
        result.Add(Datas.Fim2P)

        result.Add(Datas.Inicio3P)
        result.Add(Datas.Fim3P)

        Return result
    End Function
    ''' <summary>
    ''' Retorna uma lista com as 6 datas limite dos intercalares dos 3 períodos de uma turma.
    ''' A ordem é: inicio1p, intercalar1p, inicio2p, intercalar2p, inicio3p, intercalar3p
    ''' </summary>
    Public Shared Function DaListaDatasPeriodosIntercalares(idTurma As Integer) As List(Of Date)

        ' Indexes 0, 2 and 4 hold the period starts as in DaListaDatasPeriodos. Indexes 1, 3 and 5
        ' hold the interim (intercalar) dates instead of the period ends.
        Dim result As New List(Of Date)
        Dim Datas = (New DadosExtraTurmaService).Get(Of ConfigTurmaAvaliacao)(idTurma)
        result.Add(Datas.Inicio1P)
        result.Add(Datas.Intercalar1P)
        result.Add(Datas.Inicio2P)
        result.Add(Datas.Intercalar2P)

        result.Add(Datas.Inicio3P)
        result.Add(Datas.Intercalar3P)

        Return result
    End Function

    ''' <summary>
    ''' Só as disciplinas que são usadas por algum aluno tem turnos. Daí esta
    ''' drástica diferença de tratamento.
    ''' </summary>
    ''' <param name="pkTurma"></param>
    ''' <returns></returns>
    Public Function DaListaDisciplinasTurmaComTurnosProfActivos(pkTurma As Integer) As DataTable
        Dim db = (New TurmaService)
        Dim Dt As DataTable = db.DaListaDisciplinasTurmaComTurnosProfActivos(pkTurma)

        'O professor pode ser diferente no turno, daí a possibilidade
        'de aparecer duas vezes a mesma disciplina na turma.
        If Dt.Rows.Count > 1 Then
            ' pkDisciplinaAtual keeps the previous row's subject. Only the first row of a run of
            ' consecutive rows with the same IDDisciplina starts the duplicate test, so one run
            ' adds one entry. This relies on the rows for a subject arriving next to each other.
            ' The initial value 0 lets the very first row be tested.
            Dim pkDisciplinaAtual As Integer = 0
            ' The new rows are kept as "id#label#group" strings and added after the loop. Adding
            ' to Dt.Rows inside the For Each over Dt.Rows would change the collection being
            ' enumerated and make the loop throw.
            Dim newRowsToAdd As New List(Of String)
            For Each row As DataRow In Dt.Rows
                If pkDisciplinaAtual <> row("IDDisciplina") Then
                    'A validação de Fk_GrupoOpcaoDisciplinar serve para distinguir disciplinas com a mesma PK mas que pertencem a grupos diferentes (ex: ADM vs HSI)
                    If Dt.Select("IDDisciplina = " & row("IDDisciplina") & " AND Fk_GrupoOpcaoDisciplinar = " & row("Fk_GrupoOpcaoDisciplinar")).Length > 1 Then
                        newRowsToAdd.Add(row("IDDisciplina") & "#" & "<Todos os Turnos (" & row("Abreviatura") & ")>" & "#" & row("Fk_GrupoOpcaoDisciplinar"))
                    End If
                End If
                pkDisciplinaAtual = row("IDDisciplina")
            Next
            For i = 0 To newRowsToAdd.Count - 1
                Dim rowString As String() = Split(newRowsToAdd(i), "#")
                ' The values are positional in the table's column order. The second column gets a
                ' composite key "id#0#group", the fourth column gets the label, the ninth gets the
                ' option group, and the remaining columns get neutral values. For example, subject
                ' 15 in group 2 gives the key "15#0#2".
                Dt.Rows.Add(rowString(0), rowString(0) & "#" & 0 & "#" & rowString(2), 0, rowString(1), 0, "", 1, "0", rowString(2))
            Next
            ' AcceptChanges marks the added rows as unchanged, so later code that looks for
            ' pending changes does not treat these display-only rows as edits.
            Dt.AcceptChanges()
        End If

        Return Dt
    End Function

    Public Shared Function DaNIB(nib As String) As String

        ' The characters are scanned until the first one that IsNumeric rejects. Replace then
        ' removes every occurrence of that character from the whole string, and the result is
        ' returned at once. If every character is numeric, nib is returned unchanged.
        For i As Integer = 0 To nib.Length - 1
            Dim digito As String = nib(i).ToString
            If Not IsNumeric(digito) Then

                Return Replace(nib, digito, "")

            End If
        Next

        Return nib
    End Function

    ''' <summary>
    ''' Returns two flags in a list, read by index. Index 0 is the school's
    ''' RestringeAplicacaoDTeAdmin setting, and it is False when the school has no configuration
    ''' row. Index 1 tells whether the user's teacher record is class director (director de turma)
    ''' of any class in the school's active year.
    ''' </summary>
    Public Function DaDadosEVerificaSeAplicacaoEstaBloqueada(pkEscola As Integer, pkUtilizador As Integer) As List(Of Boolean)
        Dim res As New List(Of Boolean)

        Dim dt = DALENSINOBASICO.DB.
            Select(Configuracao.Columns.RestringeAplicacaoDTeAdmin).
            From(Configuracao.Schema).
            Where(Configuracao.Columns.Fk_Escola).
            IsEqualTo(pkEscola).
            ExecuteDataSet.Tables(0)

        If dt.Rows.Count = 0 Then
            res.Add(False)
        Else
            ' The first column of the first row is the only selected column. It is assigned to a
            ' Boolean list through VB's implicit conversion, so the stored value must be
            ' convertible to Boolean.
            res.Add(dt.Rows(0)(0))
        End If

        'Se apenas tem direitos de professor ou de director de turma, verificamos se a aplicação está bloqueada.
        'Os direitos de administrador estão bloqueados normalmente.
        Dim ProfServ = New ProfessorServiceNovoLayout()
        Dim Dept = New ProfessorService()
        Dim AnoServ = New AnoLectivoServiceNovoLayout()
        ' The user is mapped to a teacher key first, and the active year is taken from the school
        ' and not from the session. So the director check reflects the active year, even when the
        ' session is viewing another year.
        Dim pkProfessor = ProfServ.DaPKProfessorPeloPKUtilizador(pkUtilizador)
        Dim pkAnoLectivo = AnoServ.DaAnoLectivoActivo(pkEscola)
        Dim ehDirectorTurmaAlgumaTurma = Dept.VerificaProfessorDirectorTurma(pkProfessor, pkAnoLectivo)
        res.Add(ehDirectorTurmaAlgumaTurma)

        Return res

    End Function


    Public Shared Function IsAlphaNumeric(ByVal str As String) As Boolean
        ' Any character outside ASCII letters and digits makes the pattern match, and the result
        ' is False. Accented letters such as "ç" count as outside, and "" returns True because
        ' there is nothing to match.
        Dim rg As New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9]")
        If rg.IsMatch(str) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Para ver se uma data de sumário é válida
    ''' </summary>
    ''' <param name="data">data proposta</param>
    ''' <param name="dataInicio">data do início do ano lectivo</param>
    ''' <param name="dataTermo">data de termo do ano lectivo</param>
    ''' <param name="edicao">é uma data em que foi criado um novo sumário ou estamos a editar um sumário?</param>
    ''' <returns></returns>
    Public Shared Function VerificaDataSumarioValida(data As Date, dataInicio As Date, dataTermo As Date,
                                                     pkTurma As Integer, pkDisciplina As Integer, edicao As Boolean) As String

        ' Returns "" when the summary date is acceptable. Otherwise it returns a message to show.
        ' The date must first lie within dataInicio to dataTermo. Administrators are then accepted
        ' with no time check. For anyone else, the current time (Now, not the summary date) must
        ' fall inside the window that the schedule service works out for this class, subject and
        ' date.
        If Not DataEntreLimites(data, dataInicio, dataTermo) Then
            Return "Data inválida." & vbCrLf

        Else
            Dim ss = SessionHelper.GetFromSession()
            If ss.User.E_Administrador Then
                Return ""

            Else
                'As turmas do secundário podem não poder fazer sumários nem pré-sumários.
                Dim datamin = dataInicio
                ' The upper bound starts one day after dataTermo, so the whole last day of the
                ' year is inside the window before the service narrows it.
                Dim datamax = dataTermo.AddDays(1)

                Dim horServ As New HorariosService()
                ' The window check below reads datamin and datamax after this call, so their
                ' values after the call are what decide the result. The last boolean argument,
                ' edicao, picks the editing rules or the creation rules. The school's
                ' PontualidadeSumarioPermitida setting is also passed in.
                horServ.GetDatasMinMaxParaFazerSumarioNormal(datamin, datamax, data, ss.AnoLectivo.Inteiro, edicao, pkTurma, pkDisciplina, Vars.SingularCases.PontualidadeSumarioPermitida(), False)

                ' The message depends on the case. Editing shows the editing window. Creating a
                ' summary dated in the future shows when creation opens and closes. Creating one
                ' dated in the past shows only the deadline that has already passed, split into a
                ' date and a short time.
                If Not Now.IsBetween(datamin, datamax) Then
                    If edicao Then
                        Return StringExt.FormatWith("Este sumário pode ser editado de {0} a {1}.{2}Em caso de dúvida contacte o supervisor.", datamin.To_ddmmyyyyhhmmss, datamax.To_ddmmyyyyhhmmss, vbCrLf)
                    Else
                        If data > Now Then
                            Return StringExt.FormatWith("Este sumário pode ser criado desde {0} até {1}.", datamin.To_ddmmyyyyhhmmss, datamax.To_ddmmyyyyhhmmss)
                        Else
                            Return StringExt.FormatWith("Este sumário podia ser criado até {0} pelas {1} horas.", datamax.To_ddmmyyyy_ZeroPadded(), datamax.ToShortTimeString)
                        End If
                    End If
                Else
                    Return ""
                End If
            End If
        End If
    End Function

    Public Shared Function VerificaPodeEditarDiaETempoSumario(data As Date, pkTurma As Integer, pkDisciplina As Integer) As Boolean
        ' Same window test as VerificaDataSumarioValida, but always with editing rules (True) and
        ' returning only a Boolean. Here the starting limits are the start and end dates of the
        ' class's active year, from AnoLetivoService, and not dates chosen by the caller.
        Dim ss = SessionHelper.GetFromSession()
        If ss.User.E_Administrador Then
            Return True
        Else
            'As turmas do secundário podem não poder fazer sumários nem pré-sumários.
            Dim anoletivoinfo = GLOBAL_.AnoLetivoService.GetDatasAnoLectivoAtivo(pkTurma, Nothing, AppItem.Alunos)
            Dim datamin = anoletivoinfo.Inicio
            Dim datamax = anoletivoinfo.Termo

            Dim horServ As New HorariosService()
            horServ.GetDatasMinMaxParaFazerSumarioNormal(datamin, datamax, data, ss.AnoLectivo.Inteiro, True, pkTurma, pkDisciplina, Vars.SingularCases.PontualidadeSumarioPermitida(), False)


            If Not Now.IsBetween(datamin, datamax) Then

                Return False

            Else
                Return True
            End If
        End If
    End Function


    ''' <summary>
    ''' Administrators may always delete. For others, deleting needs the summary date to be valid
    ''' and the current time to fall in the window. A positive pkSumario selects the editing rules,
    ''' so an unsaved summary (0 or less) is judged by the creation rules.
    ''' </summary>
    Public Shared Function VerificaPodeEliminarSumario(data As Date, pkTurma As Integer, pkDisciplina As Integer, pkSumario As Integer) As Boolean
        Dim ss = SessionHelper.GetFromSession()

        If ss.User.E_Administrador Then
            Return True
        End If

        'As turmas do secundário podem não poder fazer sumários nem pré-sumários.
        Dim anoletivoinfo = GLOBAL_.AnoLetivoService.GetDatasAnoLectivoAtivo(pkTurma, Nothing, AppItem.Alunos)
        Dim datamin = anoletivoinfo.Inicio
        Dim datamax = anoletivoinfo.Termo

        ' A non-empty message from the full validation means the date or window failed, so
        ' deletion is refused before the second window calculation.
        If VerificaDataSumarioValida(data, datamin, datamax, pkTurma, pkDisciplina, pkSumario > 0) <> "" Then Return False
        Dim horServ As New HorariosService()
        horServ.GetDatasMinMaxParaFazerSumarioNormal(datamin, datamax, data, ss.AnoLectivo.Inteiro, pkSumario > 0, pkTurma, pkDisciplina, Vars.SingularCases.PontualidadeSumarioPermitida(), False)

        If Not Now.IsBetween(datamin, datamax) Then

            Return False

        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Works like VerificaDataSumarioValida for summaries outside teaching time, where the limits
    ''' come from the school configuration and not from the class schedule. When both the maximum
    ''' days and the maximum minutes are 0, non-administrators are not limited once the date is in
    ''' range. The window starts at the summary date on both ends, is moved by the configured
    ''' minutes and days counting only working days, and then must contain Now.
    ''' </summary>
    Public Shared Function VerificaDataSumarioNaoLectivoValida(data As Date, dataInicio As Date, dataTermo As Date,
                                                               edicao As Boolean) As String
        If Not DataEntreLimites(data, dataInicio, dataTermo) Then
            Return "Data inválida." & vbCrLf
        Else
            Dim currSess = SessionHelper.GetFromSession()
            Dim currApp = ApplicationHelper.GetFromApplication()
            If currSess.User.E_Administrador Then
                Return ""
            Else
                If (currApp.Config.NumeroMaximoDiasParaFazerSumarioNaoLetivo = 0) AndAlso (currApp.Config.NumeroMaximoMinutosParaFazerSumarioNaoLetivo = 0) Then
                    Return ""
                Else
                    'As turmas do secundário podem não poder fazer sumários nem pré-sumários.
                    Dim datamin = data
                    Dim datamax = data
                    Dim horServ As New HorariosService
                    ' The two zeros are offsets that leave the start of the window at the summary
                    ' date. Only the configured minutes and days widen it. The year is passed so
                    ' that working days can be worked out for that year.
                    horServ.UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(datamin,
                                                                         datamax,
                                                                         data,
                                                                         currSess.AnoLectivo.Inteiro,
                                                                         0,
                                                                         0,
                                                                         currApp.Config.NumeroMaximoMinutosParaFazerSumarioNaoLetivo,
                                                                         currApp.Config.NumeroMaximoDiasParaFazerSumarioNaoLetivo)
                    If Not Now.IsBetween(datamin, datamax) Then
                        If edicao Then
                            Return StringExt.FormatWith("Este sumário pode ser editado de {0} a {1}.{2}Em caso de dúvida contacte o supervisor.", datamin.To_ddmmyyyyhhmmss, datamax.To_ddmmyyyyhhmmss, vbCrLf)
                        Else
                            If data > Now Then
                                Return StringExt.FormatWith("Este sumário pode ser criado desde {0} até {1}.", datamin.To_ddmmyyyyhhmmss, datamax.To_ddmmyyyyhhmmss)
                            Else
                                Return StringExt.FormatWith("Este sumário podia ser criado até {0} pelas {1} horas.", datamax.To_ddmmyyyy_ZeroPadded(), datamax.ToShortTimeString)
                            End If
                        End If
                    Else
                        Return ""
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' The Boolean twin of VerificaDataSumarioNaoLectivoValida for deletion. The date range here is
    ''' fixed to the session year's global limits, from the start of period 1 to the end of period
    ''' 3, and is not supplied by the caller. A zero day and minute limit allows deletion.
    ''' </summary>
    Public Shared Function VerificaPodeEliminarSumarioNaoLectivo(data As Date) As Boolean
        Dim currSess = SessionHelper.GetFromSession()
        Dim currApp = ApplicationHelper.GetFromApplication()

        If currSess.User.E_Administrador Then
            Return True
        Else
            If (currApp.Config.NumeroMaximoDiasParaFazerSumarioNaoLetivo = 0) AndAlso (currApp.Config.NumeroMaximoMinutosParaFazerSumarioNaoLetivo = 0) Then
                Return True
            Else
                If Not DataEntreLimites(data,
                                        currSess.AnoLectivo.Inicio1PGlobal,
                                        currSess.AnoLectivo.Fim3PGlobal) Then

                    Return False
                Else
                    'As turmas do secundário podem não poder fazer sumários nem pré-sumários.
                    Dim datamin = data
                    Dim datamax = data
                    Dim horServ As New HorariosService
                    horServ.UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(datamin,
                                                                         datamax,
                                                                         data,
                                                                         currSess.AnoLectivo.Inteiro,
                                                                         0,
                                                                         0,
                                                                         currApp.Config.NumeroMaximoMinutosParaFazerSumarioNaoLetivo,
                                                                         currApp.Config.NumeroMaximoDiasParaFazerSumarioNaoLetivo)

                    If Not Now.IsBetween(datamin, datamax) Then
                        Return False
                    Else
                        Return True
                    End If
                End If

            End If
        End If
    End Function
    ''' <summary>
    ''' Allows editing a summary only when its date is within NumMinutos of now, counting working
    ''' days. A value of 0 in the class's ConfigTurmaSumario, or an administrator user, removes the
    ''' limit. Unlike the summary-window checks above, the window here is built around Now and the
    ''' record's date is tested against it.
    ''' </summary>
    Public Shared Function VerificaPodeEditarSumario(data As Date, pkTurma As Integer, showMsg As Boolean, pkDisciplina As Integer) As Boolean
        Dim bRes As Boolean
        Dim ss = SessionHelper.GetFromSession()

        If ss.User.E_Administrador Then
            bRes = True
        Else
            Dim nMinutos As Integer = (New DadosExtraTurmaService).Get(Of ConfigTurmaSumario)(pkTurma).NumMinutos

            If nMinutos = 0 Then
                bRes = True
            Else
                'Só pode colocar sumário e faltas do dia em que estamos até nMinutos para trás
                Dim datamin = data
                Dim datamax = data

                Dim horServ As New HorariosService
                ' The window is built from Now, with a start of -nMinutos and an end of nMinutos.
                ' The date passed in as data only seeds datamin and datamax before the call. For
                ' example, with nMinutos = 90, a record from one hour ago is inside and one from
                ' two hours ago is not.
                horServ.UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(datamin, datamax, Now, SessionHelper.GetFromSession.AnoLectivo.Inteiro, -nMinutos, 0, nMinutos, 0)
                bRes = data.IsBetween(datamin, datamax)

                If showMsg AndAlso bRes = False Then
                    ' The limit is shown in days only when it is above 1440 minutes, so exactly
                    ' 1440 shows as "1440 minutos.". CInt rounds half to even, so 2160 minutes
                    ' (1.5 days) shows "2 dias." and 3600 (2.5 days) shows "2 dias.".
                    Dim bEmDias = nMinutos > 24 * 60 '> 1 Dia (24h * 60min)
                    Dim strUnidades = nMinutos & " minutos."
                    If bEmDias Then
                        strUnidades = CInt(nMinutos / (24 * 60)) & " dias."
                    End If
                    MyMsg.W("Não pode editar sumários nem faltas cuja data de gravação diste mais de " & strUnidades)
                End If
            End If
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Identical to VerificaPodeEditarSumario, except that the limit is NumMinutosFaltas. Absences
    ''' and summaries can therefore have different edit windows, though the warning text mentions
    ''' both.
    ''' </summary>
    Public Shared Function VerificaPodeEditarFalta(data As Date, pkTurma As Integer, showMsg As Boolean, pkDisciplina As Integer) As Boolean
        Dim bRes As Boolean
        Dim ss = SessionHelper.GetFromSession()

        If ss.User.E_Administrador Then
            bRes = True
        Else
            Dim nMinutos As Integer = (New DadosExtraTurmaService).Get(Of ConfigTurmaSumario)(pkTurma).NumMinutosFaltas

            If nMinutos = 0 Then
                bRes = True
            Else
                'Só pode colocar sumário e faltas do dia em que estamos até nMinutos para trás
                Dim datamin = data
                Dim datamax = data

                Dim horServ As New HorariosService
                horServ.UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(datamin, datamax, Now, SessionHelper.GetFromSession.AnoLectivo.Inteiro, -nMinutos, 0, nMinutos, 0)
                bRes = data.IsBetween(datamin, datamax)

                If showMsg AndAlso bRes = False Then
                    Dim bEmDias = nMinutos > 24 * 60 '> 1 Dia (24h * 60min)
                    Dim strUnidades = nMinutos & " minutos."
                    If bEmDias Then
                        strUnidades = CInt(nMinutos / (24 * 60)) & " dias."
                    End If
                    MyMsg.W("Não pode editar sumários nem faltas cuja data de gravação diste mais de " & strUnidades)
                End If
            End If
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Administrators skip the IP check. For others, SumariosService validates the ip against the
    ''' class and the current school. On failure, the service's message is passed to MyMsg.W only
    ''' when showMsg is True, so silent callers just get False.
    ''' </summary>
    Public Shared Function VerificaSeIPValido(pkTurma As Integer, ip As String, showMsg As Boolean) As Boolean
        Dim res As InovarServices.ValidationResult
        Dim ss = SessionHelper.GetFromSession()

        If ss.User.E_Administrador Then
            Return True
        Else
            res = SumariosService.VerificaSeIPValido(pkTurma, ip, ApplicationHelper.GetFromApplication.Escola.ID)
            If Not res.IsValid Then
                If showMsg Then MyMsg.W(res.Message)
                Return False
            Else
                Return True
            End If
        End If

    End Function


    ''' <summary>
    ''' Lists every file under path at all depths, using an explicit stack in place of recursion.
    ''' With getdir, each subdirectory's own path is added before its files, and the root path
    ''' itself is never added. A path that does not exist returns an empty list.
    ''' </summary>
    Public Shared Function GetFilesRecursive(path As String, getdir As Boolean) As List(Of String)

        Dim strList As New List(Of String)

        'The list to store our result

        If Not My.Computer.FileSystem.DirectoryExists(path) Then Return strList
        'When the path does not exist, it throws an exceptions. So, if it doesn't exist, then give up

        Dim stack As New Stack(Of String)
        stack.Push(path)
        'Initialize the stack with your initial directory

        Do While stack.Count > 0

            ' The stack is last in, first out, so the most recently pushed subdirectory is read
            ' next. The output therefore goes depth-first, with later siblings before earlier
            ' ones, and is not sorted.
            Dim front As String = stack.Pop()
            'Take one directory

            If getdir AndAlso front <> path Then
                strList.Add(front)
            End If

            strList.AddRange(IO.Directory.GetFiles(front, "*.*"))
            'Add all files to the list

            For Each dir As String In IO.Directory.GetDirectories(front)
                stack.Push(dir)
                'Add all subdirectories to check to the stack
            Next

        Loop

        Return strList

    End Function

    ''' <summary>
    ''' The class's grade block state for the period is passed to the service as temPauta, so the
    ''' service decides availability knowing whether the grades are already locked.
    ''' </summary>
    Public Function RetificacaoAverbamentosDisponivel(pkTurma As Integer, periodo As Integer) As Boolean
        Dim servU As UtilService = New UtilService()
        Dim temPauta As Boolean = CheckIfBlockNotas(pkTurma, periodo)
        Return servU.RetificacaoAverbamentosDisponivel(pkTurma, periodo, temPauta)
    End Function

    Public Function RetificacaoAverbamentosDisponivelApenas3Periodo(pkTurma As Integer, periodo As Integer) As Boolean
        ' Only the third period can allow rectification here. Any other period returns False
        ' without calling the service or reading the block state.
        If periodo <> 3 Then
            Return False
        End If
        Dim servU As UtilService = New UtilService()
        Dim temPauta As Boolean = CheckIfBlockNotas(pkTurma, periodo)
        Return servU.RetificacaoAverbamentosDisponivel(pkTurma, periodo, temPauta)
    End Function

    ''' <summary>
    ''' Unifica o algoritmo de validação de listas de tempos para garantir que fica igual em todos os formulários.
    ''' </summary>
    Public Function VerificaListaTemposValida(tempos As List(Of InovarServices.DALDTOs.DTOTempoLectivoSimples)) As Boolean
        'Para cada tempo que não for o último, a hora de termo tem de ser posterior à hora de início do tempo que se segue.
        'Ordenar lista por tempo
        'Remover tempos vazios (vazios já foram validados, obrigatórios também já foram validados)
        tempos.RemoveAll(Function(x) x.HoraInicio = "" AndAlso x.HoraTermo = "")
        ' RemoveAll on the line above changes the caller's list, so times with both hours empty
        ' are gone from it after the call. Sorting by Tempo then lets neighbours be compared. Each
        ' time's end must not be later than the next time's start, and equal values pass. For
        ' example, an end of 09:50 (950) followed by a start of 09:45 (945) returns False.
        Dim listaTemposOrdenada = tempos.OrderBy(Function(x) x.Tempo).ToList()
        For i = 0 To listaTemposOrdenada.Count - 2
            Dim currentTempo = listaTemposOrdenada(i)
            Dim nextTempo = listaTemposOrdenada(i + 1)
            Dim currentTermo As Integer = GetIntegerTime(currentTempo.HoraTermo)
            Dim nextInicio As Integer = GetIntegerTime(nextTempo.HoraInicio)
            If (nextInicio < currentTermo) Then
                Return False
            End If
        Next
        Return True
    End Function
    Private Function GetIntegerTime(time As String) As Integer
        ' Converts "H:MM" text to an HHMM integer by padding both parts to two digits, so "8:05"
        ' becomes 805 and "14:30" becomes 1430. Integer order then matches clock order within a
        ' day. Text without a colon returns 0.
        Dim splited As String() = Trim(time).Split(":")
        If splited.Length < 2 Then
            Return 0
        End If
        Return CInt(splited(0).PadLeft(2, "0") & splited(1).PadLeft(2, "0"))
    End Function

    ''' <summary>
    ''' 2021-10-21: Introdução do bloqueio de Propostas Não Definitivas
    ''' </summary>
    Public Shared Function GetMensagemIfPropostasNaoBloqueadas(pkTurma As Integer, usaCriteriosDeAvaliacao As Boolean) As String

        ' An empty string means the proposals are already blocked and there is nothing to warn
        ' about. Otherwise the standard warning is returned.
        If CheckIfPropostasBloqueadas(pkTurma) Then Return String.Empty

        Return GetMensagemPropostasNaoBloqueadas(usaCriteriosDeAvaliacao)
    End Function

    ''' <summary>
    ''' 2021-10-21: Introdução do bloqueio de Propostas Não Definitivas
    ''' </summary>
    Public Shared Function GetMensagemPropostasNaoBloqueadas(usaCriteriosDeAvaliacao As Boolean) As String
        ' {0} and {1} are filled only when the class uses evaluation criteria. Then the text also
        ' mentions evaluation instruments. Otherwise both placeholders become empty and the
        ' sentence stays grammatical.
        Dim mensagem As String = "Enquanto a data de encerramento não estiver preenchida ou não for atingida, os docentes continuam a poder fazer/alterar propostas de avaliação{0}." & Environment.NewLine &
        "Para bloquear imediatamente o lançamento de propostas,{1} deverá definir-se uma data passada."

        If usaCriteriosDeAvaliacao Then
            Return String.Format(mensagem, " ou registar/editar instrumentos de avaliação", " bem como impossibilitar o lançamento de instrumentos de avaliação,")
        End If
        Return String.Format(mensagem, "", "")
    End Function

    ''' <summary>
    ''' 2021-10-21: Introdução do bloqueio de Propostas Não Definitivas
    ''' </summary>
    Public Shared Function CheckIfPropostasBloqueadas(pkTurma As Integer) As Boolean
        Dim serv As New TurmaServiceNovoLayout()
        ' The service returns block dates indexed by period, and the session's current period
        ' picks one. Proposals count as blocked only once Now is past that date. A missing date
        ' (no value) means they are not blocked.
        Dim result As Date? = serv.DaDatasBloqueamentoPropostasAvaliacao(pkTurma)(SessionHelper.GetFromSession.AnoLectivo.Periodo)
        Return result.HasValue AndAlso Now > result.Value
    End Function

    Public Shared Function CheckCanImportarPropostasIntercalares(pkTurma As Integer) As Boolean
        ' Importing needs the class to use proposals and the interim grades not to be blocked.
        ' Period 0 makes the block check use the session's period.
        Return CheckIfUsePropostas(pkTurma) AndAlso Not CheckIfBlockNotasIntercalares(pkTurma, 0)
    End Function

    Public Shared Function CheckCanImportarPropostas(pkTurma As Integer) As Boolean
        ' Same as the interim version, but it checks the block on final grades for the session's
        ' period.
        Return CheckIfUsePropostas(pkTurma) AndAlso Not CheckIfBlockNotas(pkTurma, 0)
    End Function

    Public Shared Function CheckIfUsePropostas(pkTurma As Integer) As Boolean
        Dim servDados As New DadosExtraTurmaService()
        ' Classes with no stored evaluation configuration follow the school-wide UtilizamPropostas
        ' setting. Once a class has its own configuration, its UsaProposta value takes over.
        If Not servDados.Exists(pkTurma, IDadosExtraTurmaService.Key.ConfigAval) Then
            Return ApplicationHelper.GetFromApplication.Config.UtilizamPropostas
        End If
        Return servDados.Get(Of ConfigTurmaAvaliacao)(pkTurma).UsaProposta
    End Function

    Public Shared Function CheckIfBlockSintesesIntercalares(pkTurma As Integer, Optional periodo As Integer = 0) As Boolean
        ' Classes at the VocacionalIntensificado level are never blocked. This is checked before
        ' any configuration is read.
        If New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(pkTurma)(NivelEnsino.VocacionalIntensificado) Then
            Return False
        End If
        Dim servDados As New DadosExtraTurmaService()

        Dim usaIntercalares As Boolean = servDados.Exists(pkTurma, IDadosExtraTurmaService.Key.ConfigAval)
        Dim currentPeriodo As Integer = SessionHelper.GetFromSession.AnoLectivo.Periodo
        ' A period from 1 to 3 replaces the session's period. The default 0 keeps the session's
        ' period, so callers can ask about a specific period or about the current one.
        If (periodo.IsBetween(1, 3)) Then currentPeriodo = periodo

        ' A class without its own evaluation configuration is treated as not blocked.
        If (Not usaIntercalares) Then Return False

        Dim config As ConfigTurmaAvaliacao = servDados.Get(Of ConfigTurmaAvaliacao)(pkTurma)

        Select Case currentPeriodo
            Case 1
                Return config.BloquearSinteses1PIntercalar
            Case 2
                Return config.BloquearSinteses2PIntercalar
            Case 3
                Return config.BloquearSinteses3PIntercalar
            ' A period outside 1 to 3 that reaches here, possible only through the session's
            ' period, is treated as blocked.
            Case Else
                'Tem de retornar alguma coisa
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Same flow as the interim syntheses check, but it reads the final syntheses flags per period.
    ''' It has no VocacionalIntensificado exemption. The servTurma instance is not used.
    ''' </summary>
    Public Shared Function CheckIfBlockSinteses(pkTurma As Integer, Optional periodo As Integer = 0) As Boolean
        Dim servTurma As New TurmaServiceNovoLayout()

        Dim servDados As New DadosExtraTurmaService()


        Dim usaIntercalares As Boolean = servDados.Exists(pkTurma, IDadosExtraTurmaService.Key.ConfigAval)
        Dim currentPeriodo As Integer = SessionHelper.GetFromSession.AnoLectivo.Periodo
        If (periodo.IsBetween(1, 3)) Then currentPeriodo = periodo

        If (Not usaIntercalares) Then Return False

        Dim config As ConfigTurmaAvaliacao = servDados.Get(Of ConfigTurmaAvaliacao)(pkTurma)

        Select Case currentPeriodo
            Case 1
                Return config.BloquearSinteses1P
            Case 2
                Return config.BloquearSinteses2P
            Case 3
                Return config.BloquearSinteses3P
            Case Else
                'Tem de retornar alguma coisa
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Same structure as the syntheses checks, reading the per-period interim grade block flags.
    ''' The vocational exemption, the missing-configuration case and the out-of-range case behave
    ''' the same: False, False and True.
    ''' </summary>
    Public Shared Function CheckIfBlockNotasIntercalares(pkTurma As Integer, Optional periodo As Integer = 0) As Boolean
        If New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(pkTurma)(NivelEnsino.VocacionalIntensificado) Then
            Return False
        End If
        Dim servDados As New DadosExtraTurmaService()

        Dim usaIntercalares As Boolean = servDados.Exists(pkTurma, IDadosExtraTurmaService.Key.ConfigAval)
        Dim currentPeriodo As Integer = SessionHelper.GetFromSession.AnoLectivo.Periodo
        If (periodo.IsBetween(1, 3)) Then currentPeriodo = periodo

        If (Not usaIntercalares) Then Return False

        Dim config As ConfigTurmaAvaliacao = servDados.Get(Of ConfigTurmaAvaliacao)(pkTurma)

        Select Case currentPeriodo
            Case 1
                Return config.Bloquear1PIntercalar
            Case 2
                Return config.Bloquear2PIntercalar
            Case 3
                Return config.Bloquear3PIntercalar
            Case Else
                'Tem de retornar alguma coisa
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Final grade version of the block check. RetificacaoAverbamentosDisponivel and
    ''' CheckCanImportarPropostas rely on it. An unconfigured class returns False, and a session
    ''' period outside 1 to 3 returns True.
    ''' </summary>
    Public Shared Function CheckIfBlockNotas(pkTurma As Integer, Optional periodo As Integer = 0) As Boolean
        If New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(pkTurma)(NivelEnsino.VocacionalIntensificado) Then
            Return False
        End If
        Dim servDados As New DadosExtraTurmaService()

        Dim usaIntercalares As Boolean = servDados.Exists(pkTurma, IDadosExtraTurmaService.Key.ConfigAval)
        Dim currentPeriodo As Integer = SessionHelper.GetFromSession.AnoLectivo.Periodo
        If (periodo.IsBetween(1, 3)) Then currentPeriodo = periodo

        If (Not usaIntercalares) Then Return False

        Dim config As ConfigTurmaAvaliacao = servDados.Get(Of ConfigTurmaAvaliacao)(pkTurma)

        Select Case currentPeriodo
            Case 1
                Return config.Bloquear1P
            Case 2
                Return config.Bloquear2P
            Case 3
                Return config.Bloquear3P
            Case Else
                'Tem de retornar alguma coisa
                Return True
        End Select
    End Function

    Public Shared Function AvaliacoesBloqueadas(idTurma As Integer, isIntercalar As Boolean, Optional periodOuIdMomento As Integer = 0) As Boolean
        ' For classes on semesters, the last argument is a moment ID and not a period. 0 picks the
        ' class's active moment, and the semester helper decides. For other classes, the argument
        ' is a period and goes to the interim or final grade check according to isIntercalar.
        If Semestres.MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(idTurma) Then
            Dim idMomento As Integer = periodOuIdMomento
            If idMomento = 0 Then idMomento = New MomentosDeAvaliacaoHelper(idTurma).GetMomentoAtivo().Id

            Return AvaliacoesSemestraisHelper.AvaliacoesBloqueadas(idTurma, idMomento)
        End If

        Return If(isIntercalar, CheckIfBlockNotasIntercalares(idTurma, periodOuIdMomento), CheckIfBlockNotas(idTurma, periodOuIdMomento))
    End Function


    Public Shared Function CheckIfCanImportEscaloesSASE() As Boolean
        Dim currSess = SessionHelper.GetFromSession()
        Dim currApp = ApplicationHelper.GetFromApplication()

        ' Importing SASE levels needs three things: an administrator or services user, one of the
        ' two SASE program options enabled for the school, and a session year of 2012 or later.
        ' Failing any one returns False.
        If (Not currSess.User.E_Administrador AndAlso Not currSess.User.E_Servicos) OrElse
            (Not currApp.Config.TemProgramaSaseInovar AndAlso Not currApp.Config.TemProgramaSaseTruncatura) OrElse
            (currSess.AnoLectivo.Inteiro < 2012) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Assigns value through the ByRef parameter and also returns it, so an assignment can be used
    ''' inside an expression. For example, If InlineAssignHelper(x, f()) &gt; 0 sets x and tests it
    ''' in one step.
    ''' </summary>
    Public Shared Function InlineAssignHelper(Of T)(ByRef assigned As T, value As T) As T
        assigned = value
        Return value
    End Function

    Public Shared Function ShowStackTracePopUp(stackTrace As String) As Boolean
        ' A blank or whitespace-only trace shows no dialog and returns False. Otherwise the error
        ' form is filled and ShowDialog is called, and then True is returned.
        If Trim(stackTrace) = "" Then
            Return False
        End If

        Dim exMsg As JErrosProgressBar = New JErrosProgressBar() With {.Erro = stackTrace}
        exMsg.PopulateForm()
        exMsg.ShowDialog()
        Return True
    End Function

    Public Shared Function BuilStackTraceString(exc As Exception) As String
        ' The message and the stack trace are separated by a blank line (two vbCrLf), so the popup
        ' shows them as two blocks.
        Return exc.Message.ToString() & vbCrLf & vbCrLf & exc.StackTrace.ToString()
    End Function

    Public Shared Function GetIcon(strName As String) As String
        ' Wraps the icon name in the UI library's icon resource handle and returns its string
        ' form.
        Return New Gizmox.WebGUI.Common.Resources.IconResourceHandle(strName).ToString()
    End Function

    Public Shared Function GetValoresReduzTurma() As DataTable
        ' Three choices with codes 0, 1 and 2. The values are added by position as a code and a
        ' label, so the columns that UI.SetStructure prepares must accept that order.
        Dim dtMvConfig As New DataTable
        UI.SetStructure(dtMvConfig)
        dtMvConfig.Rows.Add(0, "Não")
        dtMvConfig.Rows.Add(1, "Sim")
        dtMvConfig.Rows.Add(2, "Não Aplicavel")
        Return dtMvConfig
    End Function

    Public Shared Function GetAreaFormacaoVocSec() As DataTable
        ' Training area codes with labels, added by position. Each family has a round code that
        ' names the area, followed by more specific codes. Most families close with a code ending
        ' in 9 for programmes not classified elsewhere, and 999 marks an unknown area. Screens get
        ' the same fixed list on every call, because nothing is read from storage.
        Dim dtAreas As New DataTable
        UI.SetStructure(dtAreas)
        dtAreas.Rows.Add(210, "Artes")
        dtAreas.Rows.Add(211, "Belas Artes")
        dtAreas.Rows.Add(212, "Artes do Espectáculo")
        dtAreas.Rows.Add(213, "Audiovisuais e produção dos media")
        dtAreas.Rows.Add(214, "Design")
        dtAreas.Rows.Add(215, "Artesanato")
        dtAreas.Rows.Add(219, "Artes - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(220, "Humanidades")
        dtAreas.Rows.Add(221, "Religião e teologia")
        dtAreas.Rows.Add(222, "Línguas e literaturas estrangeiras")
        dtAreas.Rows.Add(223, "Língua e literatura materna")
        dtAreas.Rows.Add(225, "História e arqueologia")
        dtAreas.Rows.Add(226, "Filosofia e ética")
        dtAreas.Rows.Add(229, "Humanidades - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(310, "Ciências sociais e do comportamento")
        dtAreas.Rows.Add(311, "Psicologia")
        dtAreas.Rows.Add(312, "Sociologia e outros estudos")
        dtAreas.Rows.Add(313, "Ciência política e cidadania")
        dtAreas.Rows.Add(314, "Economia")
        dtAreas.Rows.Add(319, "Ciências sociais e do comportamento - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(320, "Informação e jornalismo")
        dtAreas.Rows.Add(321, "Jornalismo e reportagem")
        dtAreas.Rows.Add(322, "Biblioteconomia, arquivo e documentação (BAD)")
        dtAreas.Rows.Add(329, "Informação e jornalismo - Programas não classificados noutra área de formação")
        dtAreas.Rows.Add(340, "Ciências empresariais")
        dtAreas.Rows.Add(341, "Comércio")
        dtAreas.Rows.Add(342, "Marketing e publicidade")
        dtAreas.Rows.Add(343, "Finanças, banca e seguros")
        dtAreas.Rows.Add(344, "Contabilidade e fiscalidade")
        dtAreas.Rows.Add(345, "Gestão e administração")
        dtAreas.Rows.Add(346, "Secretariado e trabalho administrativo")
        dtAreas.Rows.Add(347, "Enquadramento na organização/ empresa")
        dtAreas.Rows.Add(349, "Ciências empresariais - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(380, "Direito")
        dtAreas.Rows.Add(420, "Ciências da vida")
        dtAreas.Rows.Add(421, "Biologia e bioquímica")
        dtAreas.Rows.Add(422, "Ciências do ambiente")
        dtAreas.Rows.Add(429, "Ciências da vida - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(440, "Ciências físicas")
        dtAreas.Rows.Add(441, "Física")
        dtAreas.Rows.Add(442, "Química")
        dtAreas.Rows.Add(443, "Ciências da terra")
        dtAreas.Rows.Add(449, "Ciências físicas - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(460, "Matemática e estatística")
        dtAreas.Rows.Add(461, "Matemática")
        dtAreas.Rows.Add(462, "Estatística")
        dtAreas.Rows.Add(469, "Matemática e estatística - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(480, "Informática")
        dtAreas.Rows.Add(481, "Ciências informáticas")
        dtAreas.Rows.Add(482, "Informática na óptica do utilizador")
        dtAreas.Rows.Add(489, "Informática - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(520, "Engenharia e técnicas afins")
        dtAreas.Rows.Add(521, "Metalurgia e metalomecânica")
        dtAreas.Rows.Add(522, "Electricidade e energia")
        dtAreas.Rows.Add(523, "Electrónica e automação")
        dtAreas.Rows.Add(524, "Tecnologia dos processos químicos")
        dtAreas.Rows.Add(525, "Construção e reparação de veículos a motor")
        dtAreas.Rows.Add(529, "Engenharia e técnicas afins - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(540, "Indústrias transformadoras")
        dtAreas.Rows.Add(541, "Indústrias alimentares")
        dtAreas.Rows.Add(542, "Indústrias do têxtil, vestuário, calçado e couro")
        dtAreas.Rows.Add(543, "Materiais (indústrias da madeira, cortiça, papel, plástico, vidro e outros)")
        dtAreas.Rows.Add(544, "Indústrias extractivas")
        dtAreas.Rows.Add(549, "Indústrias transformadoras - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(580, "Arquitectura e construção")
        dtAreas.Rows.Add(581, "Arquitectura e urbanismo")
        dtAreas.Rows.Add(582, "Construção civil e engenharia civil")
        dtAreas.Rows.Add(589, "Arquitectura e construção - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(620, "Agricultura, silvicultura e pescas")
        dtAreas.Rows.Add(621, "Produção agrícola e animal")
        dtAreas.Rows.Add(622, "Floricultura e jardinagem")
        dtAreas.Rows.Add(623, "Silvicultura e caça")
        dtAreas.Rows.Add(624, "Pescas")
        dtAreas.Rows.Add(629, "Agricultura, silvicultura e pescas - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(640, "Ciências veterinárias")
        dtAreas.Rows.Add(720, "Saúde")
        dtAreas.Rows.Add(721, "Medicina")
        dtAreas.Rows.Add(723, "Enfermagem")
        dtAreas.Rows.Add(724, "Ciências dentárias")
        dtAreas.Rows.Add(725, "Tecnologias de diagnóstico e terapêutica")
        dtAreas.Rows.Add(726, "Terapia e reabilitação")
        dtAreas.Rows.Add(727, "Ciências farmacêuticas")
        dtAreas.Rows.Add(729, "Saúde - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(760, "Serviços sociais")
        dtAreas.Rows.Add(761, "Serviços de apoio a crianças e jovens")
        dtAreas.Rows.Add(762, "Trabalho social e orientação")
        dtAreas.Rows.Add(769, "Serviços sociais - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(810, "Serviços pessoais")
        dtAreas.Rows.Add(811, "Hotelaria e restauração")
        dtAreas.Rows.Add(812, "Turismo e lazer")
        dtAreas.Rows.Add(813, "Desporto")
        dtAreas.Rows.Add(814, "Serviços domésticos")
        dtAreas.Rows.Add(815, "Cuidados de beleza")
        dtAreas.Rows.Add(819, "Serviços pessoais - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(840, "Serviços de transporte")
        dtAreas.Rows.Add(850, "Protecção do ambiente")
        dtAreas.Rows.Add(851, "Tecnologia de protecção do ambiente")
        dtAreas.Rows.Add(852, "Ambientes naturais e vida selvagem")
        dtAreas.Rows.Add(853, "Serviços de saúde pública")
        dtAreas.Rows.Add(859, "Protecção do ambiente - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(860, "Serviços de segurança")
        dtAreas.Rows.Add(861, "Protecção de pessoas e bens")
        dtAreas.Rows.Add(862, "Segurança e higiene no trabalho")
        dtAreas.Rows.Add(863, "Segurança militar")
        dtAreas.Rows.Add(869, "Serviços de segurança - programas não classificados noutra área de formação")
        dtAreas.Rows.Add(999, "Desconhecido ou não especificado")

        Return dtAreas
    End Function

    Public Shared Function TemAcessoFaturacao() As Boolean
        ' Users with E_GALMELIO skip the remote check. For everyone else the web service is called
        ' on every use, keyed by the school NIF.
        If SessionHelper.GetFromSession.User.E_INOVAR Then Return True
        ' The result of the remote check is returned as it is, so a failure in the web service
        ' call reaches the caller.
        Dim wsGerais As New Faturacao.ExternalServices.WebServiceFaturacao.WsGerais
        Dim nif As String = ApplicationHelper.GetFromApplication.Escola.NIF
        Return wsGerais.NifTemAcessoMenuFaturacao(nif)
    End Function

    Public Shared Sub CheckAndMostraAvisoAlteracaoSituacaoParaMT(idSituacaoExistente As Integer, idSituacaoAlterar As Integer)
        ' The warning appears only when the new situation ID is 7 and differs from the current
        ' one. Saving a student who is already in situation 7 again shows nothing.
        If idSituacaoAlterar = 7 AndAlso idSituacaoAlterar <> idSituacaoExistente Then
            Dim msg = New String() {
                "Para mover a informação do separador 'Enc. educação e aluno' para a nova turma, deve proceder-se do modo seguinte:",
                "- não alterar a situação do aluno na turma anterior;",
                "- matricular o aluno na nova turma e escolher a opção 'Transferir matrícula'.",
                "- se necessário, ajustar a data de situação do aluno na turma anterior e a de matrícula na nova (devem ter, pelo menos, um dia de diferença)."
            }

            ' The lines of the message are joined with Environment.NewLine into one text, and the
            ' two sizes are passed along with it to MyMsg.W.
            MyMsg.W(String.Join(Environment.NewLine, msg.ToList()), 350, 250)

        End If
    End Sub

End Class
