' Produces the absence-communication letter ("Comunicação de Faltas") for a class's students. A
' click, or a call to Print with a send flag, either opens a student-picker dialog or, in the
' email-communications flow, prints the current enrolment directly. Imprime drives a run: it
' resets the RGPD state, calls ImprimeMapa028 once per enrolment to append a Telerik page,
' publishes the combined document into _pdf, and then logs which guardians' data was read. The
' date range, output type and extension fields must be set before Imprime runs, and the email
' branch of Print sets them first.
Imports MembershipRolesProfiles.RGPD
Imports Telerik.Reporting
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions

Public Class EB028
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB028")
        ButtonToolTip = "Comunicação de Faltas"

        ' The button click and Print(send) both end in the private Print, so output goes the same
        ' way; only _send differs.
        SetActionToPrintClick(Sub() Print())
    End Sub


    ''' <summary>
    ''' Print(send) overwrites this, and the value stays for later calls, including clicks that
    ''' reach the parameterless Print.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Filled by PublishWithFileName at the end of Imprime and Nothing until a run completes.
    ''' </summary>
    Private _pdf() As Byte

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property


    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send

        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array places no restriction by teaching level.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded key starts as False, so callers can index any key. Only Turma
            ' and Aluno are then switched on.
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each v In [Enum].GetValues(GetType(ReportDataNeeded))
                d(v) = False
            Next

            d(ReportDataNeeded.Turma) = True
            d(ReportDataNeeded.Aluno) = True

            Return d
        End Get
    End Property

    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))

        Dim myS As SessionHelper = SessionHelper.GetFromSession
        Dim FimTrimestre As New DateTime

        ' Takes the global end date of the current term. For a period other than 1, 2 or 3,
        ' FimTrimestre keeps the default DateTime. It is used only to filter the class list for
        ' the picker dialog.
        Select Case myS.AnoLectivo.Periodo
            Case 1
                FimTrimestre = myS.AnoLectivo.Fim1PGlobal
            Case 2
                FimTrimestre = myS.AnoLectivo.Fim2PGlobal
            Case 3
                FimTrimestre = myS.AnoLectivo.Fim3PGlobal
        End Select

        Dim tipoFaltas As PreImpressao_TiposFaltas.Faltas()
        ' In the email-communications flow no dialog is shown. Absence types, the date range and
        ' PDF-or-ZIP output come from the session's report settings.
        If ReportingHelper.From_Comunicacoes_Email Then
            tipoFaltas = myS.Report.Reporting_Tipos_Faltas_Comunicacao_De_Faltas
            DefineDatas(myS.Report.Reporting_Data_Inicio_Comunicacao_De_Faltas, myS.Report.Reporting_Data_Termo_Comunicacao_De_Faltas)
            If myS.Report.Reporting_PDF_Comunicacao_De_Faltas Then
                Me._tipo = DownloadContentType.pdf
                Me._extensao = ".pdf"
            Else
                Me._tipo = DownloadContentType.zip
                Me._extensao = ".zip"
            End If
            ' all=False limits the run to myS.Report.FK_Matricula, and getDataMsg=False makes
            ' Imprime hide the warning message.
            Imprime(False, False, tipoFaltas)
        Else
            ' Preselects the enrolments already in the report selection plus the current one. The
            ' current one is added only if absent, so it is not duplicated.
            Dim l As List(Of Integer) = myS.Report.Matriculas.Keys.ToList
            If Not l.Contains(myS.Report.FK_Matricula) Then l.Add(myS.Report.FK_Matricula)
            Dim lista As List(Of DTOAlunoTurmaParaEmail) =
                New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaListaAlunosTurmaParaEmail(myS.Report.FK_Turma, FimTrimestre)
            For Each itm As DTOAlunoTurmaParaEmail In lista
                If l.Contains(itm.IDMatricula) Then
                    itm.Selected = True
                End If
            Next
            ' This branch ends with the modal dialog; nothing further is printed here.
            Using f As New JEscolheImpressaoComunicacaoDeFaltas(False)
                f.PopulateForm(lista)
                f.ShowDialog()
            End Using
        End If
    End Sub

    Private Sub DefineDatas(inicio As DateTime, termo As DateTime)
        _datainicio = inicio
        _datatermo = termo
    End Sub

    Private Sub Imprime(all As Boolean, getDataMsg As Boolean, tipoFaltas As IEnumerable(Of PreImpressao_TiposFaltas.Faltas))

        Dim l As New List(Of Integer)
        Dim myS As SessionHelper = SessionHelper.GetFromSession()
        ' Caller identity, IP and view name are captured once per run and reused by SaveRGPDLog
        ' after all pages are built.
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"
        ' Reset so the RGPD log covers only guardians loaded in this run.
        _encEdus = New List(Of DTOEncEducacao)
        ' all=True expands to every enrolment key returned for the class; otherwise one enrolment
        ' is printed.
        If all Then
            Dim matriculas = (New InovarServices.EnsinoBasico.MatriculasNovoLayoutService()).Get_PKsMatriculaEAlunoDaTurma(myS.Report.FK_Turma)
            l = matriculas.Keys.ToList
        Else
            l.Add(myS.Report.FK_Matricula)
        End If

        For Each i In l
            ImprimeMapa028(i, myS.Report.FK_Turma, tipoFaltas)
        Next

        If getDataMsg = False Then HideWarningMessage()

        ' Publishes all pages appended by ImprimeMapa028 together, using _tipo and _extensao,
        ' which must already be set. _send decides delivery.
        _pdf = PublishWithFileName(_send, _tipo, _extensao, NomeReduzidoRelatorio, False)

        ' Runs after publishing and covers only guardians whose pupil had rows, because
        ' ImprimeMapa028 adds to _encEdus after its empty-data exit.
        SaveRGPDLog(_encEdus)
    End Sub

    Private Sub ImprimeMapa028(pkMatricula As Integer, pkTurma As Integer, tipoFaltas As IEnumerable(Of PreImpressao_TiposFaltas.Faltas))
        Dim d As New List(Of PreImpressao_TiposFaltas.Faltas)
        ' Types I, J and D are always queried, followed by the requested types. Repeats of these
        ' are passed on unchanged.
        d.AddRange({PreImpressao_TiposFaltas.Faltas.I, PreImpressao_TiposFaltas.Faltas.J, PreImpressao_TiposFaltas.Faltas.D})
        d.AddRange(tipoFaltas)
        Dim impressao028 = New InovarServices.EnsinoBasico.Impressao.EB028
        Dim db = impressao028.Listar(pkMatricula, _datainicio, _datatermo, pkTurma, d.Select(Function(x) CInt(x)))
        ' An enrolment with no absence rows in the range yields no page and no guardian entry.
        If db.Rows.Count = 0 Then Exit Sub
        Dim tservice = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim eAluno = New InovarServices.GLOBAL_.Entidade
        Dim u = New InovarServices.GLOBAL_.UtilService
        Dim mService = New InovarServices.EnsinoBasico.MatriculaService()
        Dim cService = New InovarServices.EnsinoBasico.CurriculosService()
        Dim ts = New InovarServices.EnsinoBasico.TurmaService
        Dim rep = New DTOReport()
        Dim m = New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)

        eAluno.LoadAluno(m.Fk_Aluno, rep.MySession.AnoLectivo.Inteiro)

        'Encarregado de educação
        Dim eEduDto = mService.DaDadosEncarregadoEducacao(m.Fk_EncarregadoEducacao)
        _encEdus.Add(eEduDto)
        Dim nomeEncEdu = eEduDto.Nome
        ' Line breaks in the stored residence become spaces so the address prints on one line.
        Dim moradaEncEdu = Replace(eEduDto.Residencia, vbCrLf, " ")
        ' For example, CP4 1000 and CP3 001 give "1000-001 " followed by the locality.
        Dim codPostal = eEduDto.CP4 & "-" & eEduDto.CP3 & " " & eEduDto.Localidade

        'Diretor de Turma
        Dim dtDto = ts.DaDadosDirectorTurma(pkTurma)
        Dim nomeDT = dtDto.Nome
        Dim DiaAtendimento = dtDto.DiaAtendimentoTexto
        Dim HoraAtendimento = dtDto.HoraAtendimento

        'Cargo do assina o documento
        Dim nivTurma = tservice.VerificaAnoTurmaPelaTurma(pkTurma)
        ' A non-short-circuit Or over two level flags. EFA classes at either level sign as
        ' "Docente Titular"; all others sign as "Diretor de Turma".
        Dim TemTitularTurma = nivTurma(NivelEnsino.CursosEFA_B3_Sec) Or nivTurma(NivelEnsino.CursosEFA_B3_2_Ciclo)
        Dim cargoAss = If(TemTitularTurma, "Docente Titular", "Diretor de Turma")
        Dim idNEnsino = cService.DaIDNivelEnsinoPelaTurma(pkTurma)
        ' Each legend uses this pattern: the recovered legend becomes "RECUP - Falta Recuperada".
        ' The unjustified legend formats each loaded key and value the same way and joins them
        ' with "; ".
        Dim t = "{0} - Falta {1}"
        Dim rept As Relatorios.Alunos.EB028
        rept = New Relatorios.Alunos.EB028(New Relatorios.Alunos.EB028.Construtor With {.Ano = ts.DaNomeAnoTurma(pkTurma),
                                                                        .CargoAssinatura = cargoAss,
                                                                        .CodPostal = codPostal,
                                                                        .Concelho = rep.MyApp.Escola.LocalidadeImpressao,
                                                                        .DataDiretorTurma = Utils.ConstroiDataExtenso(Now.Date, True),
                                                                        .DataXaY = $"de {_datainicio.To_ddmmyyyy_ZeroPadded()} até {_datatermo.To_ddmmyyyy_ZeroPadded}",
                                                                        .DiaSemana = DiaAtendimento,
                                                                        .DiretorTurma = u.ReduzNomeEColocaPriLetraMaiuscula(nomeDT),
                                                                        .EncEducacao = nomeEncEdu,
                                                                        .HoraAtendimento = HoraAtendimento,
                                                                        .IDRelatorio = NomeReduzidoRelatorio,
                                                                        .Localidade = eEduDto.Localidade,
                                                                        .Morada = moradaEncEdu,
                                                                        .NomeAluno = eAluno.Nome,
                                                                        .NumProcesso = CStr(eAluno.Processo),
                                                                        .Observacoes = rep.MySession.Report.Reporting_Obs_Comunicacao_De_Faltas,
                                                                        .Turma = ts.DaDesignacaoTurma(pkTurma),
                                                                        .LegendaTabelaFaltasInjustificadas = String.Join("; ", impressao028.FaltasCarregadas.Select(Function(x) t.FormatWith(x.Key, x.Value))),
                                                                        .LegendaTabelaFaltasRecuperadas = t.FormatWith("RECUP", "Recuperada"),
                                                                        .CondFaltasRecuperadas = rep.MySession.Report.EB028ComFaltasRecuperadas})

        ' The session flag picks where the rows go: the recovered-absence sub-report or the
        ' unjustified-absence source. The same flag is also passed as CondFaltasRecuperadas.
        If rep.MySession.Report.EB028ComFaltasRecuperadas Then
            rept.AddSubRecRows(db)
        Else
            rept.AddSubInjSource(db)
        End If

        rept.SetToReport()
        ' Appends this student's page to the document that Imprime publishes afterwards.
        AddPage(rept, _tipo, False)
    End Sub

    Private _ip As String
    Private _vista As String
    Private _encEdus As List(Of DTOEncEducacao)
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _datainicio As DateTime
    Private _datatermo As DateTime
    Private _tipo As DownloadContentType
    Private _extensao As String

    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of DTOEncEducacao))
        ' Nothing is logged when no guardian was loaded. Otherwise each guardian becomes an EncEdu
        ' entity, with Morada marked as the restricted field viewed.
        If encEdus.HasItems Then
            Dim camposRestritos = {"Morada"}.ToList
            ''Log RGPD
            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(_ip,
                 _vista,
                 InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, BdItem.EncEdu),
                 camposRestritos, _entUtilizador))
        End If
    End Sub

End Class
