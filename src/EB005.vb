' Produces the enrolment certificate report, one page per student enrolment, from a toolbar
' button. A click checks that a student is selected, records the user, caller IP and view label
' for the personal-data log, and opens an options dialog. When options are chosen, Generate clears
' the shared list of student/enrolment pairs and runs the page-building work as an asynchronous
' task, followed by Finish. ImprimeMapa005 fills one set of report formula fields per student and
' adds it as a page. Finish publishes the pages into _pdf and writes a personal-data log entry for
' the students that got a page.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarServices.RGPD_Helper
Imports i9.Services.Reports
Imports MembershipRolesProfiles.RGPD
Imports Relatorios.Alunos
Imports Relatorios.Alunos.EB005
Imports Relatorios.Common

Public Class EB005
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Publish flag passed to PublishWithFileName in Finish. It keeps True unless Print(send) set
    ''' it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' This field, _ip and _vista are captured in Print() before the dialog opens. SaveRGPDLog
    ''' reads them after the asynchronous work ends.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    ''' <summary>
    ''' Student/enrolment pairs for the pages actually built. Generate clears it for each run, the
    ''' worker loop fills it, and Finish uses its count to decide between a warning and publishing.
    ''' </summary>
    Private idAlunoIdMatricula As New List(Of IdsAlunoMatricula)

    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB005")
        ButtonToolTip = "Certidão de Matrícula"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' An empty array, so the button declares no teaching levels.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Starts every ReportDataNeeded value as False, then marks only Turma and Aluno as required.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each x In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(x) = False
            Next
            dic(ReportDataNeeded.Turma) = True
            dic(ReportDataNeeded.Aluno) = True
            Return dic
        End Get
    End Property

    Private Sub Print()
        Dim my As SessionHelper = SessionHelper.GetFromSession
        ' Zero means no student is selected, so the dialog is never shown.
        If my.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"

        Dim escolhe As New JEscolhe_ASE_Observacoes(my.Report.FK_Aluno)
        ' Generate runs only when the dialog raises SelecionouOpcoes, carrying the chosen options.
        AddHandler escolhe.SelecionouOpcoes, AddressOf Generate
        escolhe.ShowDialog()
    End Sub

    Private Sub Generate(sase As Boolean, obs As String, tipo As DownloadContentType, extensao As String, ComMorada As Boolean, comBI As Boolean)
        Dim task As New ASyncTask
        Dim dtoR As New DTOReport
        idAlunoIdMatricula.Clear()
        task.Run(Sub() Print(sase, obs, tipo, extensao, ComMorada, comBI, dtoR), Sub() Finish(sase, tipo, extensao, ComMorada, comBI))
    End Sub
    ''' <summary>
    ''' Each entry in Report.Matriculas has the student id as Value and an enrolment id as Key. If
    ''' the student has no class record in the current school year, the page uses the last year the
    ''' student attended. A student with neither is skipped and gets no pair in idAlunoIdMatricula.
    ''' </summary>
    Private Sub Print(sase As Boolean, obs As String, tipo As DownloadContentType, extensao As String, ComMorada As Boolean, comBI As Boolean, dtoReport As DTOReport)
        Dim ANO_ACTUAL = dtoReport.MySession.AnoLectivo.Inteiro

        Dim aluSrv As New InovarServices.GLOBAL_.AlunoService
        Dim utilSrv = New InovarServices.GLOBAL_.UtilService
        For Each idAlu In dtoReport.MySession.Report.Matriculas
            Dim AnoTurmaAluno = aluSrv.DaAnoTurmaAlunoV2(idAlu.Value, ANO_ACTUAL)
            If AnoTurmaAluno Is Nothing Then
                Dim AnoLectivoForm = aluSrv.DaUltimoAnoLectivoFrequentadoPeloAluno(idAlu.Value)
                If AnoLectivoForm > 0 Then
                    ImprimeMapa005(idAlu.Value, AnoLectivoForm, sase, obs, tipo, extensao, ComMorada, comBI, dtoReport)

                    Dim atma = aluSrv.DaAnoTurmaAlunoV2(idAlu.Value, AnoLectivoForm)
                    If atma IsNot Nothing Then
                        ' In the fallback case, the enrolment id comes from that year's class
                        ' record (0 if it is empty), not from the entry's Key.
                        idAlunoIdMatricula.Add(New IdsAlunoMatricula(idAlu.Value, utilSrv.TryGetValue(atma.Fk_Matricula, 0)))
                    End If
                End If
            Else
                ImprimeMapa005(idAlu.Value, ANO_ACTUAL, sase, obs, tipo, extensao, ComMorada, comBI, dtoReport)
                idAlunoIdMatricula.Add(New IdsAlunoMatricula(idAlu.Value, idAlu.Key))
            End If
        Next
    End Sub
    Private Sub Finish(sase As Boolean, tipo As DownloadContentType, extensao As String, ComMorada As Boolean, comBI As Boolean)
        ' An empty list means no page was built, so nothing is published or logged.
        If idAlunoIdMatricula.Count = 0 Then
            MyMsg.W("Não foram encontradas matrículas para este(a) aluno(a).")
        Else
            _pdf = PublishWithFileName(_send, tipo, extensao, NomeReduzidoRelatorio)
            SaveRGPDLog(idAlunoIdMatricula, sase, ComMorada, comBI)
        End If
    End Sub

    ''' <summary>
    ''' Builds one certificate page for a student and school year. Class, order number, ASE level
    ''' and enrolment come from that year's class record. If there is no record, they keep their
    ''' defaults of 0 or empty.
    ''' </summary>
    Private Sub ImprimeMapa005(pkAluno As Integer, anoLectivo As Integer, ase As Boolean, obs As String, tipo As DownloadContentType, extensao As String, ComMorada As Boolean, comBI As Boolean, dtoReport As DTOReport)
        Me.Cursor = Cursors.WaitCursor

        Dim _utilSRV = New InovarServices.GLOBAL_.UtilService
        Dim _alunosSRV = New InovarServices.GLOBAL_.AlunoService
        Dim _turmaSRV = New TurmaServiceNovoLayout
        Dim _curSRV = New CurriculosService
        Dim _nvSRV As New TurmaServiceNovoLayout

        Dim dtoMorada As DTOMoradaNaturalidadeAluno = New InovarServices.EnsinoBasico.AlunoService().Get_DadosMoradaNaturalidade(pkAluno)
        Dim esteEstaFinanciadaAQuadro = _nvSRV.CheckTurmaFinanciadaPOPH(dtoReport.MySession.Report.FK_Turma)

        Using report As New Global.Relatorios.Alunos.EB005.Relatorio(esteEstaFinanciadaAQuadro)
            Dim dtsFormulas As New List(Of Formula)

            Dim idAluno As New DALIDENT.IdentAluno(pkAluno)


            Dim anoActual As String = ""
            Dim turmaActual As String = ""
            Dim numord As Integer = 0
            Dim idturma As Integer = 0
            Dim escalao As String = ""

            Dim idMatricula As Integer

            Dim atm = _alunosSRV.DaAnoTurmaAlunoV2(pkAluno, anoLectivo)

            If atm IsNot Nothing Then
                Dim Nomeano = atm.NomeAno
                Dim NomeTurma = atm.Turma
                ' If the student's year differs from the class's year, the class label gets the
                ' year as a prefix. For example, NomeAno "8º ano" and Turma "A" give "8º A", and
                ' the year label becomes AnoNaTurma followed by "na".
                If atm.Fk_Ano <> atm.Fk_AnoNaTurma Then
                    NomeTurma = $"{Nomeano.Replace("ano", "")}{NomeTurma}"
                    Nomeano = $"{atm.AnoNaTurma} na"
                End If
                If Trim(anoActual) = "" Then
                    anoActual = Nomeano
                Else
                    anoActual = anoActual & " / " & Nomeano
                End If
                If Trim(turmaActual) = "" Then
                    turmaActual = NomeTurma
                Else
                    turmaActual = turmaActual & " / " & NomeTurma
                End If
                idturma = atm.Fk_Turma
                numord = atm.NumeroOrdem
                escalao = atm.Escalao
                idMatricula = atm.Fk_Matricula
            End If

            Dim formula As New Formula

            ' With this setting on, the printed number is the process number, not the class order
            ' number.
            If dtoReport.MyApp.Config.NumPautaTurmaProcesso Then numord = idAluno.NumeroProcesso

            Dim turma As New DALENSINOBASICO.Turma(idturma)

            Dim Escola As New DALIDENT.EscolasAgrupamento(turma.Fk_Escola)
            Dim nomeEscola = If(Escola.IsNew, "", Escola.NomeEscola)


            Dim matt = New Matricula(idMatricula)
            Dim niveis_Enadolescematrc As Dictionary(Of NivelEnsino, Boolean) =
                _turmaSRV.VerificaNivelPeloAno(matt.Fk_Nivel)
            Dim atmanoanterior = _alunosSRV.DaAnoTurmaAlunoV2(pkAluno, anoLectivo - 1)

            ' Prior attendance means a class record exists for anoLectivo - 1. It drives
            ' TextoFrequencia below.
            Dim TeveFrequencia = atmanoanterior IsNot Nothing

            ' The identifier suffix is the NISS when one exists. If the document option was
            ' chosen, it is replaced by the document type name and number.
            Dim tosend = If(idAluno.SubsidioNumero = "", "", $", com o NISS {idAluno.SubsidioNumero}")
            If comBI Then
                Dim utilSrvDoc As New InovarServices.GLOBAL_.UtilService
                tosend = $", com o {utilSrvDoc.DaTipoIdentificacao(idAluno.Id_TipoDocIdent)} {idAluno.OutroDocIdent}"
            End If

            formula.NomeChefeSA = dtoReport.MyApp.Escola.NomeChefeServicos
            formula.NomeEscola = dtoReport.MyApp.Escola.NomeImpressao
            formula.NomeAluno = idAluno.Nome
            formula.NISS = tosend

            formula.NomePai = idAluno.Pai
            formula.NomeMae = idAluno.Mae
            formula.DataNascimento = idAluno.Nascimento
            formula.Freguesia = dtoMorada.Naturalidade.Freguesia
            formula.Concelho = dtoMorada.Naturalidade.Concelho

            ' In VB, + binds tighter than &, so 2023 gives "2023 / 2024".
            formula.AnoLetivoCorrente = anoLectivo & " / " & anoLectivo + 1

            formula.Ano = anoActual
            formula.Turma = turmaActual
            formula.Numero = Utils.CString(numord)
            formula.NumProcesso = Utils.CString(idAluno.NumeroProcesso)
            ' The printed locality falls back to the school's Freguesia when LocalidadeImpressao
            ' is empty.
            formula.ConcelhoEscola =
                If(dtoReport.MyApp.Escola.LocalidadeImpressao = "", dtoReport.MyApp.Escola.Freguesia,
                   dtoReport.MyApp.Escola.LocalidadeImpressao)
            formula.DataCertidao = Utils.ConstroiDataExtenso(Now, False)
            formula.ServicoAdmin = dtoReport.MyApp.Escola.TipoChefeServicosAdministrativos
            formula.PrintaASE = ase
            formula.Ase = escalao


            formula.Estrangeiro = dtoMorada.Naturalidade.Estrangeiro
            formula.Naturalidade = dtoMorada.Naturalidade.NaturalidadePais
            'preenche a morada

            Dim tp As DTOCodigoPostal = _utilSRV.DaDadosCodigoPostal(_utilSRV.TryGetValue(idAluno.Id_Codigo_Postal, ""))
            Dim cp4 = tp.CP4
            Dim cp3 = tp.CP3
            Dim localidade = tp.Localidade
            ' Formats as residence lines, a line break, then postal code and locality, for example
            ' "Rua X Lote 2" then "1000-100 Lisboa".
            Dim morada =
                    String.Format("{0} {1}{4}{2}-{3} {5}", idAluno.Residencia, idAluno.Residencia2, cp4, cp3,
                                  Environment.NewLine, localidade)
            ' The address, followed by a blank line, comes first in Obs only when requested. The
            ' dialog's free text is appended after it.
            formula.Obs = If(ComMorada, morada & Environment.NewLine & Environment.NewLine, "")
            formula.Obs &= If(obs.Length > 0, obs, "")
            formula.Secundario = niveis_Enadolescematrc(NivelEnsino.Secundario)
            formula.IDRelatorio = ButtonText

            Dim tosend_curso = ""

            ' For secondary enrolments, the course comes from the student's first active
            ' secondary-qualification record. If there is none, it comes from the class's course.
            If niveis_Enadolescematrc(NivelEnsino.Secundario) Then
                Dim _do = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema) _
        .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
        .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
        .ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioCollection)()


                If _do.Count = 0 Then
                    tosend_curso = _curSRV.DaCursoDaTurma(turma.Pk_Turma).Nome
                Else
                    tosend_curso = _curSRV.DaCurso(_do.First.Fk_Curriculo).Nome
                End If

            End If
            formula.Curso = tosend_curso

            Dim txto = ""

            ' Situations 2, 3 and 4 print the situation date with annulled, transferred or
            ' excluded-for-absences wording. Every other situation prints the current-enrolment
            ' sentence.
            Select Case matt.Fk_SituacaoDaMatricula

                Case 2
                    txto =
                        $" - Esteve matriculado(a) até {matt.DataSituacaoDaMatricula.To_ddmmyyyy_ZeroPadded} neste estabelecimento de ensino, tendo anulado a matricula após esta data "
                Case 3
                    txto =
                        $" - Esteve matriculado(a) até {matt.DataSituacaoDaMatricula.To_ddmmyyyy_ZeroPadded} neste estabelecimento de ensino, tendo sido transferido(a) após esta data "
                Case 4
                    txto = $" - Esteve matriculado(a) até {matt.DataSituacaoDaMatricula.To_ddmmyyyy_ZeroPadded} neste estabelecimento de ensino, tendo sido excluído(a) por faltas após esta data "
                Case Else
                    ' The grade is looked up only for artistic enrolments. A positive grade makes
                    ' the sentence name the grade and class. Otherwise it names the year with "
                    ' ano" removed, plus the class.
                    Dim grau = If(EMatriculaArtistica(matt, turma.Pk_Turma), DaGrauMatricula(idMatricula, turma.Fk_Ano), 0)
                    Dim bco = If(grau > 0, $"no {grau}º grau, na turma {formula.Turma}", $"na turma {Replace(formula.Ano, " ano", "")} {formula.Turma}")
                    If tosend_curso <> "" Then
                        txto = $" - Está matriculado(a) no corrente ano letivo de {formula.AnoLetivoCorrente} neste estabelecimento de ensino, {bco}, {tosend_curso}, com número {formula.Numero}" & ""
                    Else
                        txto = $" - Está matriculado(a) no corrente ano letivo de {formula.AnoLetivoCorrente} neste estabelecimento de ensino, {bco}, com número {formula.Numero}" & ""
                    End If
            End Select

            formula.TextoSituacao = txto

            formula.TeveFrequencia = TeveFrequencia

            If TeveFrequencia Then
                Dim _turmaSRV2 = New TurmaServiceNovoLayout
                Dim srvi = New InovarServices.GLOBAL_.UtilService
                ' The prior-year sentence is written only when that year's enrolment situation is
                ' in the enrolled set. Otherwise TextoFrequencia stays unset even though
                ' TeveFrequencia is True.
                If srvi.GetSituacoesMatriculado.Contains(atmanoanterior.Fk_SituacaoDaMatricula) Then
                    ' For anoLectivo 2023 this gives "2022/2023".
                    Dim anotxt = $"{anoLectivo - 1}/{anoLectivo}"
                    Dim transi = If(atmanoanterior.Transitou, "com", "sem")
                    Dim k = _turmaSRV2.VerificaNivelPeloAno(atmanoanterior.Fk_Ano)
                    ' Specialised artistic course years are described as "do curso", all others as
                    ' "de escolaridade". Pre-school years get their own sentence without a
                    ' pass/fail result.
                    Dim dequal = If(k(NivelEnsino.CursosArtisticosEspecializados), "do curso", "de escolaridade")
                    Dim tosend2 As String
                    tosend2 = If(k(NivelEnsino.PreEscolar), "Frequentou, no ano letivo {0}, o Pré escolar".FormatWith(anotxt),
                             "Frequentou, {0} aproveitamento, no ano letivo {1}, o {2} {3}".FormatWith(transi, anotxt, atmanoanterior.AnoNaTurma, dequal))
                    Dim matAnoAnterior = New Matricula(atmanoanterior.Fk_Matricula)
                    Dim esteEMatriculaArtistica = EMatriculaArtistica(matAnoAnterior, atmanoanterior.Fk_Turma)
                    ' For an artistic enrolment with a positive grade, the sentence names the
                    ' grade instead of the year.
                    If esteEMatriculaArtistica Then
                        Dim gau = DaGrauMatricula(atmanoanterior.Fk_Matricula, atmanoanterior.Fk_Ano)
                        If gau > 0 Then
                            tosend2 = "Frequentou, {0} aproveitamento, no ano letivo {1}, o {2}º grau".FormatWith(transi, anotxt, gau)
                        End If
                    End If

                    formula.TextoFrequencia = tosend2
                End If
            End If

            report.AddSource(formula)
            report.SetToReport()

            ' The page is added here, and Finish publishes all pages after every student has been
            ' processed.
            AddPage(report, tipo)


        End Using

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Returns False when none of the three artistic flags is set. With a flag set, it returns True
    ''' only if the class is artistic. Otherwise the function ends without Return, which yields VB's
    ''' default False.
    ''' </summary>
    Private Function EMatriculaArtistica(m As DALENSINOBASICO.Matricula, idTurma As Integer) As Boolean
        If Not _
               m.AlunoComEnsinoArticulado AndAlso Not m.EnsinoArtisticoIntegrado AndAlso Not m.EnsinoArtisticoSupletivo _
            Then
            Return False
        ElseIf CursoArtisticoHelper.TurmaIsArtistico(idTurma) = True Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Starts from the grade tied to the class year. It then reads the positive grades on the
    ''' enrolment's lines, leaving out lines with situation 5. The year grade is kept if no line has
    ''' a grade or one matches it; otherwise the highest line grade wins. For example, year grade 3
    ''' with lines {2, 4} returns 4, and with lines {3, 5} returns 3.
    ''' </summary>
    Private Function DaGrauMatricula(pkMatricula As Integer, idAnoTurma As Integer) As Integer
        Dim grauPorAnoAluno = EnsinoArtistico.ArtisticoServiceNew.GetGrauPeloIdAno(idAnoTurma)
        Dim dt = DALENSINOBASICO.DB.Select(LinhaMatricula.Columns.Grau).From(LinhaMatricula.Schema) _
            .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
            .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5) _
            .And(LinhaMatricula.Columns.Grau).IsGreaterThan(0) _
            .ExecuteDataSet().Tables(0)
        Dim ls As New List(Of Integer)
        For Each dr As DataRow In dt.Rows
            ls.Add(dr(0))
        Next
        If ls.Count = 0 OrElse ls.Contains(grauPorAnoAluno) Then
            Return grauPorAnoAluno
        Else
            Return ls.Max
        End If
    End Function


    ''' <summary>
    ''' Logs the personal fields shown on the certificate for every student/enrolment pair. These
    ''' are always the birth date, the NISS or the document (matching the identifier printed), the
    ''' address if it was included, and ASE under the financial entity if it was printed. The IP,
    ''' view label and user come from the values captured in Print().
    ''' </summary>
    Private Sub SaveRGPDLog(idAlunoIdMatricula As List(Of IdsAlunoMatricula), ase As Boolean, ComMorada As Boolean, comBI As Boolean)
        If idAlunoIdMatricula.HasItems Then
            Dim camposXentidadeRGPD As New Dictionary(Of TipoEntidadeRGPD, List(Of String))
            camposXentidadeRGPD(TipoEntidadeRGPD.Ident) = New List(Of String) From {"Data nascimento"}
            camposXentidadeRGPD(TipoEntidadeRGPD.Ident).Add(If(comBI, "Doc. Ident", "NISS"))
            If ComMorada Then camposXentidadeRGPD(TipoEntidadeRGPD.Ident).Add("Morada")
            If ase Then
                camposXentidadeRGPD(TipoEntidadeRGPD.Financeiro) = New List(Of String) From {"ASE"}
            End If

            ' The third argument is True exactly when the ASE entry was added above.
            SaveRGPDLogAlunosMatriculas(idAlunoIdMatricula, True,
                                        camposXentidadeRGPD.ContainsKey(TipoEntidadeRGPD.Financeiro), False, False,
                                        False, False, _ip, "InovarAlunos", _vista, _entUtilizador, camposXentidadeRGPD)
        End If
    End Sub

End Class
