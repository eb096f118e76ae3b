' Builds the "Certificado de Qualificações" report for the student held in the session report
' context, as Word or PDF. Print checks the student, records who is viewing for the RGPD log, and
' then either asks for options in JOpcoesCEF003 or, when auto-clicked, goes straight to
' GeraFicheiro with the options stored earlier. GeraFicheiro can hand the job to CEF005 or CEF004
' through PrintOtherReport. Otherwise it renders one document per CEF enrolment that has a
' conclusion date, using Imprime (older layout) or Imprime2022. The documents are then merged or
' zipped, sent or published on the bus, and the access is logged.
#Region " Imports "

Imports System.Collections.Generic
Imports System.IO

Imports SubSonic

Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Web.Extensions

Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT

Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Vocacional
Imports InovarServices.CrystalReportsExtensions
Imports InovarAlunos.EmbeddedResources
Imports InovarServices.EnsinoBasico.Habilitacao.DTO
Imports InovarMais.Reporting

#End Region

Public Class CEF003
    Inherits ButtonTelerik
    Implements IAmReportButton

    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Chooses the delivery path at the end of GeraFicheiro: True downloads through SendFile, False
    ''' publishes an ImprimeRelatorio message. It is also passed on to CEF005/CEF004 when printing
    ''' is delegated.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Set once in the constructor. When True, Print skips the options dialog and GeraFicheiro
    ''' skips the percurso check and the delegation to other reports.
    ''' </summary>
    Private _autoclicked As Boolean
    ''' <summary>
    ''' Final bytes of the last run: a merged PDF, a single Word document or a zip of Word
    ''' documents. It is cleared to Nothing when nothing could be rendered.
    ''' </summary>
    Private _pdf As Byte()
    Private _extensao As String
    Private _comCabecalho As Boolean
    ''' <summary>
    ''' _tipo, _extensao, _comCabecalho and this flag are filled only by the five-argument Print
    ''' overload and are read only on the auto-clicked path.
    ''' </summary>
    Private _incluirRegistoParticipacao As Boolean
    Private _tipo As DownloadContentType
    ''' <summary>
    ''' _entUtilizador, _ip and _vista are captured in Print before any generation. SaveRGPDLog
    ''' relies on them, so GeraFicheiro must not run before Print has set them.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    ''' <summary>
    ''' Registers Print as the click action. The button text is resolved with the certification name
    ''' helper from the base ToString and "CEF003".
    ''' </summary>
    Public Sub New(autoclicked As Boolean)
        _autoclicked = autoclicked
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), "CEF003")
        Me.ButtonToolTip = "Certificado de Qualificações"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Used as both the downloaded file name (plus extension) and the footer label, and combined
    ''' with the tooltip to form the RGPD view name.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Sets only the delivery flag. The tipo, extension and option fields keep whatever values they
    ''' already had, which matters only when auto-clicked.
    ''' </summary>
    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print

        _send = send

        Print()

    End Sub

    ''' <summary>
    ''' Entry point for automated printing: it stores every option so the auto-clicked path of Print
    ''' can pass them to GeraFicheiro without a dialog.
    ''' </summary>
    Public Overloads Sub Print(send As Boolean, tipo As DownloadContentType, extensao As String, comCabecalho As Boolean, incluirRegistoParticipacao As Boolean)

        _send = send
        _tipo = tipo
        _extensao = extensao
        _comCabecalho = comCabecalho
        _incluirRegistoParticipacao = incluirRegistoParticipacao

        Print()

    End Sub

    ''' <summary>
    ''' Returns an empty array, so no teaching level is declared for this report.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Starts with every ReportDataNeeded value set to False and then marks only Aluno as required.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each i As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(i) = False
            Next
            res(ReportDataNeeded.Aluno) = True
            Return res
        End Get
    End Property

    ''' <summary>
    ''' Stops before doing any work when no student is selected (FK_Aluno = 0). The RGPD context is
    ''' captured before branching so both paths can log.
    ''' </summary>
    Private Overloads Sub Print()


        If SessionHelper.GetFromSession().Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = UI.General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        ' Auto-clicked runs always pass False for the 2022 Word model, so they render through
        ' Imprime, the older layout.
        If _autoclicked Then
            GeraFicheiro(_tipo, _extensao, _comCabecalho, _incluirRegistoParticipacao, False)
            Exit Sub
        End If

        ' The dialog calls Imprime_ with the chosen options. Generation happens inside that
        ' callback, not after ShowDialog returns.
        Dim form = New JOpcoesCEF003
        form.Opcoes = AddressOf Imprime_
        form.ShowDialog()

    End Sub

    ''' <summary>
    ''' Adapter from the dialog's PrePrintDTO to GeraFicheiro. The dialog path is the only one that
    ''' can choose the 2022 model.
    ''' </summary>
    Private Sub Imprime_(data As PrePrintDTO)

        GeraFicheiro(data.Formato, data.Extensao, data.ComCabecalho, data.IncluirRegistoParticipacao, data.ModeloWordAPartir2022)

    End Sub

    ''' <summary>
    ''' Reads the student and school year from the session again, so both must be unchanged since
    ''' Print. The PDF or Word output depends on tipo; any other value renders nothing and leads to
    ''' the no-records warning.
    ''' </summary>
    Private Sub GeraFicheiro(tipo As DownloadContentType, extensao As String, comCabecalho As Boolean, incluirRegistoParticipacao As Boolean, modeloWordAPartir2022 As Boolean)
        Dim pkAluno As Integer = SessionHelper.GetFromSession().Report.FK_Aluno
        Dim anoLectivo As Integer = SessionHelper.GetFromSession().AnoLectivo.Inteiro


        ' Only interactive runs check the student's percurso. Levels are tried in the order EB3,
        ' EB2, EB1, each using the highest year id in its FK_Anos.
        If Not _autoclicked Then

            Dim dicVerificaPercurso = New AlunoService().VerificaPercursoAluno(pkAluno)

            Dim VerificaPercursoAlunoEB1 As DTOVerificaPercurso
            Dim VerificaPercursoAlunoEB2 As DTOVerificaPercurso
            Dim VerificaPercursoAlunoEB3 As DTOVerificaPercurso
            Dim naoEhCEF As Boolean = False

            VerificaPercursoAlunoEB1 = dicVerificaPercurso(NivelEnsino.EB1)
            VerificaPercursoAlunoEB2 = dicVerificaPercurso(NivelEnsino.EB2)
            VerificaPercursoAlunoEB3 = dicVerificaPercurso(NivelEnsino.EB3)

            ' Once naoEhCEF becomes True, the later levels are skipped. It becomes True only when
            ' a level is CEF and PrintOtherReport returns False for it.
            If Not naoEhCEF AndAlso VerificaPercursoAlunoEB3.IsCEF Then
                If Not PrintOtherReport(VerificaPercursoAlunoEB3.FK_Anos.Max, pkAluno, tipo, extensao) Then
                    naoEhCEF = True
                End If
            End If

            If Not naoEhCEF AndAlso VerificaPercursoAlunoEB2.IsCEF Then
                If Not PrintOtherReport(VerificaPercursoAlunoEB2.FK_Anos.Max, pkAluno, tipo, extensao) Then
                    naoEhCEF = True
                End If
            End If

            If Not naoEhCEF AndAlso VerificaPercursoAlunoEB1.IsCEF Then
                If Not PrintOtherReport(VerificaPercursoAlunoEB1.FK_Anos.Max, pkAluno, tipo, extensao) Then
                    naoEhCEF = True
                End If
            End If

            ' Reached with naoEhCEF False when no level was CEF or when every CEF level was
            ' handled by PrintOtherReport. In both cases the warning is shown and nothing more is
            ' generated here.
            If Not naoEhCEF Then
                MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
                Exit Sub
            End If

        End If

        ' One entry per CEF enrolment, carrying the enrolment, class and conclusion date. An empty
        ' list means the student had no CEF.
        Dim dados = (New MatriculasNovoLayoutService).DaListaPKMatriculasCEFEDataConclusaoDoAluno(pkAluno)
        If dados.Count = 0 Then
            MyMsg.W("O(A) aluno(a) selecionado(a) não teve CEF.")
            Exit Sub
        End If

        ' Entries without a valid conclusion date (checked by EData) are ignored here and in the
        ' loop below. If none remain, the run stops.
        If dados.Where(Function(x) EData(x.DataConclusao)).Count = 0 Then
            MyMsg.W("O(A) aluno(a) selecionado(a) não tem data(s) de conclusão preenchidas.")
            Exit Sub
        End If

        ' Collects one rendered stream per printable enrolment. Every exit after this point calls
        ' Clean so the streams are released.
        Dim pdfs As New List(Of Stream)

        ' Obter os dados do aluno...
        Dim U = New InovarServices.GLOBAL_.UtilService()
        Dim entAluno As New IdentAluno(pkAluno)
        Dim tipodoc = U.DaTipoIdentificacao(entAluno.Id_TipoDocIdent, False)
        ' Stays empty when the document has no validity date. Otherwise it becomes " válido até
        ' dd-mm-yyyy", ready to append to the document line.
        Dim validade As String = ""
        If entAluno.ValidadeDocIdentHasValue Then
            validade = " válido até " & entAluno.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded
        End If

        ' A single enrolment that fails CanPrint aborts the whole run. Streams already rendered
        ' are discarded rather than sent partially.
        For Each reg In dados.Where(Function(x) EData(x.DataConclusao))
            If Not CanPrint(reg.PK_Matricula) Then
                MyMsg.W("Não existem registos para imprimir.")
                Clean(pdfs)
                Exit Sub
            End If
            ' The 2022 model takes the whole IdentAluno. The older layout takes name and birth
            ' date separately, plus the student key for its own lookups.
            If modeloWordAPartir2022 Then
                pdfs.Add(Imprime2022(reg.PK_Matricula, entAluno, tipodoc, entAluno.OutroDocIdent, reg.DataConclusao, tipo, comCabecalho, incluirRegistoParticipacao, anoLectivo, validade, reg.PK_Turma))
            Else
                pdfs.Add(Imprime(reg.PK_Matricula, pkAluno, entAluno.Nome, entAluno.Nascimento, tipodoc, entAluno.OutroDocIdent, reg.DataConclusao, tipo, comCabecalho, incluirRegistoParticipacao, anoLectivo, validade, reg.PK_Turma))
            End If
        Next
        ' Imprime and Imprime2022 return Nothing for an output type other than PDF or Word; those
        ' entries are dropped before counting.
        pdfs.RemoveAll(Function(pdf) pdf Is Nothing)

        If pdfs.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            _pdf = Nothing
            Exit Sub
        End If

        ' PDF streams are merged into one document in list order.
        If tipo = DownloadContentType.PDF Then

            _pdf = Utils.JuntarVariosPDFsNumSo(Me, pdfs, False)

        ElseIf tipo = DownloadContentType.WORD Then

            ' Only a single 2022 document is sent as a plain .doc, overriding the extension. With
            ' several documents, or with the older layout, the Word streams are zipped with .doc
            ' entry names and the caller's extension is kept.
            If modeloWordAPartir2022 AndAlso pdfs.Count = 1 Then
                extensao = ".doc"
                _pdf = pdfs.First.ToByteArray(8192)
            Else
                _pdf = Zip.CompressStreamsToByteArray(pdfs, ".doc")
            End If

        End If

        ' Both branches carry the same bytes and name. Clean and the RGPD log run only after
        ' delivery, so the streams are still open while _pdf is used.
        If _send Then
            MyBase.SendFile(_pdf, NomeReduzidoRelatorio & extensao, tipo)
        Else
            ' The published message carries the same extension and content type as the download.
            Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, extensao, tipo))
        End If

        Clean(pdfs)
        ' Logs access to the birth date and identity document of this one student, only after a
        ' successful delivery.
        SaveRGPDLog({pkAluno})
    End Sub

    ''' <summary>
    ''' Gate for each enrolment: True only when all five values (sociocultural, científica,
    ''' tecnológica, prática and PAF) are at least 3. Example: 4, 3, 5, 3 with PAF 2.5 fails because
    ''' 2.5 &lt; 3. When neither level matches, or no record exists, every value stays 0 and the
    ''' result is False.
    ''' </summary>
    Private Function CanPrint(pkMatricula As Integer) As Boolean
        Dim serviceUtil = New UtilService
        Dim resVerificaNivel = (New TurmaServiceNovoLayout).VerificaNivelPelaMatricula(pkMatricula)

        Dim ent = New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
        Dim componenteSociocultural As Integer
        Dim componenteCientifica As Integer
        Dim paf As Double

        Dim ect, componenteTecnologica, componentePratica As Integer

        ' Qualifica_Nivel3 reads the student's Habilitacoes3CicloCEF row. CEF_4_Ano reads the
        ' CEF_4eCFC record for the enrolment's year.
        If resVerificaNivel(NivelEnsino.Qualifica_Nivel3) Then
            Dim ehCef = New Habilitacoes3CicloCEF(Habilitacoes3CicloCEF.Columns.Fk_Aluno, ent.Fk_Aluno)
            If Not ehCef.IsNew Then
                componenteSociocultural = CInteger(ehCef.MediaSociocultural)
                componenteCientifica = CInteger(ehCef.MediaCientifica)
                paf = ehCef.Paf
                ect = ehCef.Ect
                componenteTecnologica = CInteger(ehCef.MediaTecnologica)
                ' The practical component is derived from ECT and PAF by
                ' DaMediaComponentePraticaCEF. The averages are converted with CInteger before
                ' comparison, but PAF stays a Double.
                componentePratica = serviceUtil.DaMediaComponentePraticaCEF(CInteger(ehCef.Ect), CInteger(ehCef.Paf))
            End If
        ElseIf resVerificaNivel(NivelEnsino.CEF_4_Ano) Then
            Dim h4eCFC = New InovarServices.EnsinoBasico.Habilitacao.CEF_4eCFC().GetHabilitationComCargaHoraria(ent.Fk_Aluno, ent.Fk_AnoNaTurma)
            If h4eCFC IsNot Nothing Then
                componenteSociocultural = CInteger(h4eCFC.MediaSociocultural)
                componenteCientifica = CInteger(h4eCFC.MediaCientifica)
                paf = h4eCFC.PAF
                ect = h4eCFC.ECT
                componenteTecnologica = CInteger(h4eCFC.MediaTecnologica)
                componentePratica = serviceUtil.DaMediaComponentePraticaCEF(CInteger(h4eCFC.ECT), CInteger(h4eCFC.PAF))
            End If
        End If

        ' The Integer values widen to Double so PAF can be compared on the same list.
        Dim l As New List(Of Double) From {componenteSociocultural, componenteCientifica, componenteTecnologica, componentePratica, paf}
        Return l.All(Function(x) x >= 3)
    End Function

    ''' <summary>
    ''' Returns True only if another report was printed for this year. False tells GeraFicheiro to
    ''' carry on with the CEF003 certificate.
    ''' </summary>
    Private Function PrintOtherReport(fkAno As Integer, pkAluno As Integer, tipo As DownloadContentType, extensao As String) As Boolean

        Dim result = New ImpressoesServiceNovoLayout().VerificaSeImprimeCertidaoEQual(pkAluno, fkAno)

        ' Item1 decides whether a certidão or qualification document applies at all. Item2 selects
        ' which report prints it.
        If Not (result.Item1) Then
            Return False
        End If

        Dim rel1 As CEF005
        Dim rel2 As CEF004

        ' 1 selects CEF005, 2 selects CEF004, and any other value returns False. Both are
        ' constructed with True and receive the same delivery flag, type and extension.
        If result.Item2 = 1 Then

            rel1 = New CEF005(True)
            rel1.Visible = False
            ' The child report is added hidden to this button's Controls and given the session id
            ' before Print, which it needs in order to deliver.
            Me.Controls.Add(rel1)
            rel1.SetSessionId(Me.SessionId)
            rel1.Print(_send, tipo, extensao)
            Return True

        ElseIf result.Item2 = 2 Then

            rel2 = New CEF004(True)
            rel2.Visible = False
            Me.Controls.Add(rel2)
            rel2.SetSessionId(Me.SessionId)
            rel2.Print(_send, tipo, extensao)
            Return True

        End If

        Return False

    End Function

    ''' <summary>
    ''' 4. Imprime o BI (apenas o último: CEF 2014, CEF 2008 e (quando não há CEF) CEB 2008
    ''' </summary>
    ''' <param name="pkMatricula">Ano Curricular 3/4 que requisitou o CEF</param>
    ''' <remarks></remarks>
    Private Function Imprime(pkMatricula As Integer, pkAluno As Integer, nomeAluno As String, dataNascimento As Date, tipodoc As String, doc As String, dataconclusao As String, tipo As DownloadContentType, comCabecalho As Boolean, incluirRegistoParticipacao As Boolean,
                              anoLetivo As Integer, validadeBI As String, pkTurma As Integer) As Stream

        ' Stays Nothing when tipo is neither PDF nor Word, and the caller then drops the entry.
        Dim pdfToBeReturned As Stream = Nothing

        Dim app = ApplicationHelper.GetFromApplication()

        Dim dadosMoradaNaturalidade As DTOMoradaNaturalidadeAluno = (New AlunoService).Get_DadosMoradaNaturalidade(pkAluno)
        Dim todosAnosCEFAteClassificado = (New ImpressaoCEFService).VerificaAlunoCerificacaoEscolarNew(pkMatricula)

        ' Obter o cabeçalho e rodapé do relatório Crystal Reports através do SubReport...
        Dim cfReport As New DTOReport

        Dim outrosCursos As List(Of Integer) = {14, 15, 16, 17}.ToList
        ' The participation table is always fetched here, even when not requested, because its row
        ' count decides whether the subreport can be shown.
        Dim dtRegistoParticipacao = ImpressoesService.GetDTRegistoParticipacao(pkAluno, app.Config.TemProfissional, app.Escola_Profissional.Nome, app.Config_profissional.AnoCurricular123, True, outrosCursos)

        ' Switches the option off when there is no participation data, so the
        ' IncluirRegistoParticipacao formula matches what subreport 2 can actually display.
        If incluirRegistoParticipacao AndAlso dtRegistoParticipacao.Rows.Count = 0 Then
            incluirRegistoParticipacao = False
        End If
        Dim service = New CurriculosService
        Dim nomeCurso = service.DaNomeCursoDaTurma(pkTurma)
        Dim util = New UtilService
        Dim ent = New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
        Dim realizouPAF As Boolean = Nothing
        ' Imprime o mapa das disciplinas...
        Using rpt As New CEF003_Certificado

            ' The Header subreport is filled before any formula is set. The Footer is filled last,
            ' using the report's short name.
            cfReport.FillHeader(rpt.Subreports("Header"))

            rpt.SetFormula("Aluno", nomeAluno)
            rpt.SetFormula("Concelho", DirectCast(dadosMoradaNaturalidade.Naturalidade, DTOMoradaNaturalidadeAluno_Comum).Concelho)
            rpt.SetFormula("DataNascimento", dataNascimento.To_ddmmyyyy_ZeroPadded)
            rpt.SetFormula("Doc_Aluno", tipodoc)
            rpt.SetFormula("Num_Doc_Aluno", doc)
            rpt.SetFormula("ValidadeDoc", validadeBI)
            rpt.SetFormula("Curso", nomeCurso)


            ' 14-01-2016
            realizouPAF = True

            ' Each pair maps a formula name to its value, and "Cientifica" is given its accent on
            ' the way in. Any failure to set one is swallowed, so a key the template lacks does
            ' not stop the certificate.
            For Each kvp As KeyValuePair(Of String, String) In (New ImpressaoCEFService).ImprimeMapaCEF003(pkMatricula, realizouPAF)
                Try
                    rpt.SetFormula(kvp.Key, kvp.Value.Replace("Cientifica", "Científica"))
                Catch
                End Try
            Next

            rpt.SetFormula("Escola", cfReport.MyApp.Escola.NomeImpressao)
            rpt.SetFormula("CargoDireccao", cfReport.MyApp.Escola.TipoOrgaoGestao)
            rpt.SetFormula("DataImpresso", ConstroiDataExtenso(Now(), False))
            ' dataconclusao arrives as text and is parsed with CDate, so it must be in a date form
            ' the current culture accepts.
            rpt.SetFormula("DataConclusao", CDate(dataconclusao).To_ddmmyyyy_ZeroPadded)

            rpt.SetFormula("Estrangeiro", dadosMoradaNaturalidade.Naturalidade.Estrangeiro)
            rpt.SetFormula("Naturalidade", dadosMoradaNaturalidade.Naturalidade.NaturalidadePais)
            rpt.SetFormula("ECertificadoEscolar", todosAnosCEFAteClassificado)

            ' Campos formula criados...

            rpt.SetFormula("RealizouPAF", realizouPAF)
            rpt.SetFormula("ComCabecalho", comCabecalho)
            rpt.SetFormula("IncluirRegistoParticipacao", incluirRegistoParticipacao)
            rpt.SetFormula("TipoPercurso", util.GetTipoPercursoCEF(ent.Fk_Nivel))
            rpt.SetFormula("Nivel", util.GetNivelQualificacaoCEF(ent.Fk_Nivel))

            ' Participação em outras atividades... - SUBREPORT -
            rpt.Subreports(2).Database.Tables(0).SetDataSource(dtRegistoParticipacao)

            ' Desenha o cabeçalho e rodapé...
            cfReport.FillFooterCEF(rpt.Subreports("Footer"), NomeReduzidoRelatorio)

            ' The report is closed explicitly and then disposed by the Using block; the exported
            ' stream is returned after both.
            If tipo = DownloadContentType.PDF Then

                pdfToBeReturned = rpt.ExportToStream(ExportFormatType.PortableDocFormat)

            ElseIf tipo = DownloadContentType.WORD Then

                pdfToBeReturned = rpt.ExportToStream(ExportFormatType.WordForWindows)

            End If

            rpt.Close()

        End Using

        Return pdfToBeReturned

    End Function
    ''' <summary>
    ''' Fixed print order of the component groups in the 2022 grade map. Keys must match the
    ''' Componente text exactly, accents included.
    ''' </summary>
    Private Shared ReadOnly OrdemImpressaoComponentes As New Dictionary(Of String, Integer) From {
        {"Sociocultural", 1},
        {"Científica", 2},
        {"Tecnológica", 3},
        {"Prática", 4}
    }
    ''' <summary>
    ''' Unknown or missing components rank Integer.MaxValue and so sort after the four known groups.
    ''' Example: "Tecnológica" ranks 3, "Outra" ranks Integer.MaxValue.
    ''' </summary>
    Private Shared Function ObtemRankComponente(componente As String) As Integer
        If componente Is Nothing Then
            Return Integer.MaxValue
        End If

        Dim idx As Integer = Nothing
        If OrdemImpressaoComponentes.TryGetValue(componente, idx) Then
            Return idx
        End If

        Return Integer.MaxValue
    End Function
    ''' <summary>
    ''' Renders the 2022 certificate layout. The grade map comes from one of two sources depending
    ''' on the enrolment's level, while identity, school, QR code, learning, citizenship and
    ''' participation data fill the other subreports and formulas.
    ''' </summary>
    Private Function Imprime2022(pkMatricula As Integer, aluno As IdentAluno, tipodoc As String, doc As String, dataconclusao As String, tipo As DownloadContentType, comCabecalho As Boolean, incluirRegistoParticipacao As Boolean, anoLetivo As Integer, validadeBI As String, pkTurma As Integer) As Stream

        Dim pdfToBeReturned As Stream = Nothing

        Dim app = ApplicationHelper.GetFromApplication()

        Dim dadosMoradaNaturalidade = (New AlunoService).Get_DadosMoradaNaturalidade(aluno.Pk_IdentAluno)

        ' Obter o cabeçalho e rodapé do relatório Crystal Reports através do SubReport...
        Dim cfReport As New DTOReport

        ' Stays Nothing unless participation was requested. Subreport 4 then gets Nothing, and the
        ' IncluirRegistoParticipacao formula becomes 'False'.
        Dim dtRegistoParticipacao As DataTable = Nothing
        If incluirRegistoParticipacao Then
            Dim outrosCursos As List(Of Integer) = {14, 15, 16, 17, 27}.ToList()
            dtRegistoParticipacao = ImpressoesService.GetDTRegistoParticipacao(aluno.Pk_IdentAluno, app.Config.TemProfissional, app.Escola_Profissional.Nome, app.Config_profissional.AnoCurricular123, True, outrosCursos)
        End If
        Dim ent = New InovarServices.EnsinoBasico.MatriculaService().GetAlunoCurso(pkMatricula)
        Dim resVerificaNivel = (New TurmaServiceNovoLayout).VerificaNivelPelaMatricula(pkMatricula)

        Dim serviceUtil = New UtilService
        Dim matricula = (New InovarDal.DALENSINOBASICO.Matricula(pkMatricula))
        ' The CEF term type decides IsCEFTipo4 (exactly "4") and is also printed as TipoCurso.
        Dim qualificacao = serviceUtil.GetTipoTermoCEF(matricula.Fk_Nivel)
        Dim isCEFTipo4 = qualificacao = "4"

        ' Certificate fields default to empty strings, so a student with no habilitação record
        ' still renders with blanks.
        Dim folha As String = ""
        Dim livro As String = ""
        Dim codigodoc As String = ""
        Dim numerodoc As String = ""
        Dim passeJovem As String = ""
        Dim areasExperienciasPIT As String = ""
        Dim dl54 As Boolean = False
        Dim LinkCertificado As String = ""
        Dim paf As String = ""
        Dim ect As String = ""

        Dim componenteSociocultural As Integer
        Dim componenteCientifica As Integer
        Dim componenteTecnologica As Integer
        Dim componentePratica As Integer

        Dim nomeCurso = New CurriculosService().DaCursoDaTurma(pkTurma)
        Dim ctReportProf = New DataTable

        Dim ultimoAnoCEF As NivelEnsino

        ' Qualifica_Nivel3 takes the grade map from ImprimeMapaCEF003_2022 with discipline 502
        ' filtered out. CEF_4_Ano builds the map by hand. With neither level, the table stays
        ' empty.
        If resVerificaNivel(NivelEnsino.Qualifica_Nivel3) Then
            ctReportProf = SelectToDT((New ImpressaoCEFService).ImprimeMapaCEF003_2022(pkMatricula, anoLetivo, nomeCurso.PK_Curso), "Pk_Disciplina <> 502")

            ' The learning and citizenship subreports are queried with this level: B234 when the
            ' enrolment also matches B234, otherwise TecnologicoB3.
            ultimoAnoCEF = If(resVerificaNivel(NivelEnsino.B234), NivelEnsino.B234, NivelEnsino.TecnologicoB3)


            Dim ehCef = New Habilitacoes3CicloCEF(Habilitacoes3CicloCEF.Columns.Fk_Aluno, ent.fkAluno)
            If Not ehCef.IsNew Then
                folha = ehCef.Folha
                livro = ehCef.Livro
                codigodoc = ehCef.CodigoDocumentoCertificado
                numerodoc = ehCef.NumeroDocumentoCertificado
                passeJovem = ehCef.PasseJovemCertificado
                areasExperienciasPIT = ehCef.AreaExperienciasDesenvolvidasPIT
                dl54 = ehCef.CertificadoDiplomaDL54
                LinkCertificado = ehCef.LinkCertificado
                paf = ehCef.Paf.ToString
                ect = ehCef.Ect.ToString
                componenteSociocultural = CInteger(ehCef.MediaSociocultural)
                componenteCientifica = CInteger(ehCef.MediaCientifica)
                componenteTecnologica = CInteger(ehCef.MediaTecnologica)
                componentePratica = serviceUtil.DaMediaComponentePraticaCEF(CInteger(ehCef.Ect), CInteger(ehCef.Paf))
            End If

        ElseIf resVerificaNivel(NivelEnsino.CEF_4_Ano) Then
            ultimoAnoCEF = NivelEnsino.CEF_4_Ano
            ' Looked up by student and the enrolment's year; Nothing leaves every certificate
            ' field at its default and the map empty.
            Dim h4eCFC = New InovarServices.EnsinoBasico.Habilitacao.CEF_4eCFC().GetHabilitationComCargaHoraria(aluno.Pk_IdentAluno, matricula.Fk_AnoNaTurma)
            If h4eCFC IsNot Nothing Then
                folha = h4eCFC.Folha
                livro = h4eCFC.Livro
                codigodoc = h4eCFC.CodigoDocumentoCertificado
                numerodoc = h4eCFC.NumeroDocumentoCertificado
                passeJovem = h4eCFC.PasseJovemCertificado
                areasExperienciasPIT = h4eCFC.AreasExperienciasDesenvolvidasPIT
                dl54 = h4eCFC.CertificadoDiplomaDL54
                LinkCertificado = h4eCFC.LinkCertificado
                paf = h4eCFC.PAF.ToString
                ect = h4eCFC.ECT.ToString

                componenteSociocultural = CInteger(h4eCFC.MediaSociocultural)
                componenteCientifica = CInteger(h4eCFC.MediaCientifica)
                componenteTecnologica = CInteger(h4eCFC.MediaTecnologica)
                componentePratica = serviceUtil.DaMediaComponentePraticaCEF(CInteger(h4eCFC.ECT), CInteger(h4eCFC.PAF))
                ' Same seven columns, in the order used by the positional Rows.Add calls below:
                ' discipline, component, discipline name, module, workload, grade and order.
                ctReportProf = New DataTable
                ctReportProf.Columns.Add("Pk_Disciplina", GetType(Integer))
                ctReportProf.Columns.Add("Componente", GetType(String))
                ctReportProf.Columns.Add("Disciplina", GetType(String))
                ctReportProf.Columns.Add("Modulo", GetType(String))
                ctReportProf.Columns.Add("CampoExtra1", GetType(String))
                ctReportProf.Columns.Add("Classificacao", GetType(String))
                ctReportProf.Columns.Add("Ordem", GetType(Integer))
                ctReportProf.AcceptChanges()
                Dim TurmaService = New TurmaServiceNovoLayout
                Dim servicoCurso = New InovarServices.EnsinoBasico.Vocacional.CursoService
                Dim servicoUtilLocal = New UtilService
                Dim servicoMatriculaVoc = New InovarServices.EnsinoBasico.Vocacional.MatriculaService
                Dim matricula_ = (New InovarDal.DALENSINOBASICO.Matricula(pkMatricula))
                Dim fkTurma As Integer = matricula_.Fk_Turma
                Dim listaDisc As List(Of DTODisciplina) = TurmaService.DaListaDeDisciplinasNaTurma(fkTurma, True, True)

                Dim cefDict As Dictionary(Of Integer, DTODisciplina) = listaDisc.GroupBy(Function(x) x.Pk_Disciplina).ToDictionary(Function(x) x.Key, Function(v) v.First)
                Dim pkDisciplina As Integer
                Dim fkOpcao As Integer
                Dim listaModulos As List(Of DTOModulo)
                Dim dtMatriculas As DataTable
                Dim pkLinha As Integer
                ' Discipline 502 is skipped here, matching the filter used on the Qualifica path.
                For Each nota As CEF_4eCFCNota In h4eCFC.Disciplinas.Where(Function(x) x.FK_Disciplina <> 502)
                    ' Technological entries produce one row per discipline: the discipline name
                    ' goes in the Modulo column, the Disciplina column is left empty, and a
                    ' workload of 0 prints as "--".
                    If nota.Categoria = "Tecnológica" Then
                        ' Overwrites the Nota on the record object itself, turning a blank or "0"
                        ' into "--".
                        If String.IsNullOrWhiteSpace(nota.Nota) OrElse nota.Nota = "0" Then
                            nota.Nota = "--"
                        End If
                        ctReportProf.Rows.Add(nota.FK_Disciplina, nota.Categoria, "", nota.Disciplina, If(nota.CargaHoraria = 0, "--", nota.CargaHoraria.ToString()), nota.Nota, nota.Ordem)
                    Else
                        ' Other components produce one row per module of the discipline's matrix,
                        ' for this and earlier years. Disciplines missing from the class list add
                        ' no rows.
                        pkDisciplina = nota.FK_Disciplina
                        If cefDict.ContainsKey(pkDisciplina) Then
                            fkOpcao = cefDict(pkDisciplina).Fk_GrupoOpcaoDisciplinar
                            listaModulos = servicoCurso.ListarModulosDaMatrizDoMesmoAnoEAnosAnteriores(pkDisciplina, fkTurma, fkOpcao)

                            ' Finds this enrolment's line for the discipline, ignoring lines whose
                            ' Fk_SituacaoMatricula is 5.
                            dtMatriculas = InovarDal.DALENSINOBASICO.DB.Select(InovarMais.Core.Web.Extensions.Subsonic.Group(LinhaMatricula.Pk_LinhaMatriculaColumn, "Pk_LinhaMatricula")).From(InovarDal.DALENSINOBASICO.Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(pkMatricula).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).ExecuteDataSet.Tables(0)

                            pkLinha = 0
                            If dtMatriculas.Rows.Count > 0 Then
                                ' When no line exists, pkLinha stays 0 and the module grade
                                ' lookups below find nothing.
                                pkLinha = dtMatriculas.Rows(0).Try(Of Integer)("Pk_LinhaMatricula", 0)
                            End If

                            Dim modNota As String
                            Dim nomeCompleto As String

                            For Each modulo As DTOModulo In listaModulos
                                modNota = ""
                                Dim ultimoAnoPorModulo = modulo.UltimoAnoDaDistribuicao
                                ' The workload comes from the module's last distribution year. A
                                ' missing year or a value of 0 prints as "--".
                                If ultimoAnoPorModulo IsNot Nothing Then modNota = ultimoAnoPorModulo.CargaHoraria.ToString()

                                If String.IsNullOrWhiteSpace(modNota) OrElse modNota = "0" Then
                                    modNota = "--"
                                End If

                                Dim nota1 As String = ""
                                ' DefaultIfEmpty substitutes a new, empty LinhaMatricula when the
                                ' module has no grade line. Its Nota then goes through the same
                                ' blank and "0" check.
                                Dim lm As InovarServices.EnsinoBasico.Vocacional.DTO.LinhaMatricula = servicoMatriculaVoc.ListarLinhaMatriculaModulo(modulo.Pk_MatrizModuloVocacional, {pkLinha}).DefaultIfEmpty(New InovarServices.EnsinoBasico.Vocacional.DTO.LinhaMatricula).FirstOrDefault()
                                If lm IsNot Nothing Then nota1 = lm.Nota

                                If String.IsNullOrWhiteSpace(nota1) OrElse nota1 = "0" Then
                                    nota1 = "--"
                                End If
                                ' The module label is "Cod - Descricao", and each module row
                                ' carries the module's own order.
                                nomeCompleto = String.Format("{0} - {1}", modulo.Cod, modulo.Descricao)
                                ctReportProf.Rows.Add(nota.FK_Disciplina, nota.Categoria, nota.Disciplina, nomeCompleto, modNota, nota1, modulo.OrdemModulo)
                            Next

                        End If
                    End If
                Next

            End If

        End If


        ' The table is re-sorted by component rank only. LINQ OrderBy is stable, so rows keep
        ' their insertion order within each group. CopyToDataTable would throw on an empty
        ' sequence, hence the row check.
        If ctReportProf.Rows.Count > 0 Then
            'ordenar por categoria
            ctReportProf = ctReportProf.
                            AsEnumerable().
                            OrderBy(Function(r As DataRow) ObtemRankComponente(r.Field(Of String)("Componente"))).
                            CopyToDataTable()
        End If

        ' Any final classification below 3 prints as "0". Example: 2 gives "0" and 4 gives "4".
        Dim num = serviceUtil.DaClassificacaoFinalCursoCEF(componenteSociocultural, componenteCientifica, componenteTecnologica, componentePratica)
        Dim classificacaoFinal = If(num < 3, 0, num).ToString
        ' A class key of 0 short-circuits, so the POPH service is not called.
        Dim poph = pkTurma <> 0 AndAlso New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(pkTurma)
        Dim isDL54 = CertificadosDiplomasReportsHelper.TemDL54(aluno.Pk_IdentAluno, anoLetivo, dl54)

        Using rpt As New CEF003_Certificado_2022
            ' Works on a copy so the application's shared logo table does not gain the extra POPH
            ' column. The fund logo is written to the first row, which must exist.
            Dim logo As DataTable = app.Logo.Copy

            logo.Columns.Add("POPH", GetType(Byte()))
            logo.AcceptChanges()
            If poph Then
                logo.Rows(0)("POPH") = (New ImagensService).DaLogotipoFundoSocialRelatoriosByte(1)
            End If
            ' The resized logo table becomes the main data source (table 0). The QR code from
            ' LinkCertificado goes to table 1.
            Dim ct = RedimensionaLogosCrystal(rpt, logo, 1.45, 4.6, 0, 0)

            rpt.Database.Tables(0).SetDataSource(ct)

            ' Subreport 3 is the grade map. Its FCT classification prints "--" when ECT is blank
            ' or "0", while PAF is passed as is.
            rpt.Subreports(3).Database.Tables(0).SetDataSource(ctReportProf) 'SUBREPORT 03 Mapa de notas - ProfDT
            rpt.Subreports(3).SetFormula("CargaHorariaFCT", InovarServices.EnsinoBasico.Vocacional.EstagioService.GetTotalHorasECT(matricula.Pk_Matricula).ToString) 'SUBREPORT 03 Mapa de notas
            rpt.Subreports(3).SetFormula("ClassificacaoFCT", If(String.IsNullOrWhiteSpace(ect) OrElse ect = "0", "--", ect))
            rpt.Subreports(3).SetFormula("ClassificacaoPAF", paf)

            Dim ctQRCode = InovarServices.EnsinoBasico.ImpressoesService.GetDTQRCode(LinkCertificado)
            rpt.Database.Tables(1).SetDataSource(ctQRCode) 'Subreport QRCode

            Dim ctReportAprendizagem = ImpressoesService.GetDTAprendizagem(aluno.Pk_IdentAluno, ultimoAnoCEF, app.Config.TemProfissional, app.Escola_Profissional.Nome, app.Config_profissional.AnoCurricular123)
            rpt.Subreports(0).Database.Tables(0).SetDataSource(ctReportAprendizagem)
            ' Formula fields get a quoted Boolean, so a non-empty table sets MostraAprendizagem to
            ' the text 'True'. The same pattern drives MostraCidadania,
            ' IncluirRegistoParticipacao, MostraAreasExperienciasDesenvolvidasPIT and IsPDF.
            rpt.DataDefinition.FormulaFields("MostraAprendizagem").Text = "'" & (ctReportAprendizagem IsNot Nothing AndAlso ctReportAprendizagem.Rows.Count > 0) & "'"
            rpt.Subreports(1).SetFormula("AreasExperienciasDesenvolvidasPIT", areasExperienciasPIT) 'SUBREPORT 01 Habilitacoes e percurso 
            rpt.Subreports(1).SetFormula("DL54", isDL54) 'SUBREPORT 01 Habilitacoes e percurso 

            'SUBREPORT 02 Capacidades
            Dim ctReportCidadania = ImpressoesService.GetDTCidadania(aluno.Pk_IdentAluno, ultimoAnoCEF, app.Config.TemProfissional, app.Escola_Profissional.Nome, app.Config_profissional.AnoCurricular123)
            rpt.Subreports(2).Database.Tables(0).SetDataSource(ctReportCidadania)
            rpt.DataDefinition.FormulaFields("MostraCidadania").Text = "'" & (ctReportCidadania IsNot Nothing AndAlso ctReportCidadania.Rows.Count > 0) & "'"

            'SUBREPORT 04 Registo participacao
            rpt.Subreports(4).Database.Tables(0).SetDataSource(dtRegistoParticipacao)
            ' The course name is printed without the word "Curso ", both here and in
            ' CompetenciasProfissionais.
            rpt.SetFormula("Curso", nomeCurso.Nome.Replace("Curso ", ""))
            rpt.SetFormula("ClassificacaoFinal", classificacaoFinal)
            ' Date texts are switched from dd-mm-yyyy to dd/mm/yyyy for this layout, unlike the
            ' hyphenated form in Imprime.
            rpt.SetFormula("DataConclusaoCurso", dataconclusao.Replace("-", "/"))
            rpt.SetFormula("DataEmissao", Now.Date.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
            rpt.SetFormula("DataNascimento", aluno.Nascimento.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
            rpt.SetFormula("Escola", app.Escola.NomeImpressao)

            rpt.SetFormula("EstabelecimentoEnsinoCurso", app.Escola.NomeImpressao)
            rpt.SetFormula("Fls", folha)
            rpt.SetFormula("LocalEmissao", app.Escola.LocalidadeImpressao)
            rpt.SetFormula("NomeTitular", aluno.Nome)
            rpt.SetFormula("NumeroDocumentoIdentificacao", aluno.OutroDocIdent)
            rpt.SetFormula("NumeroLivroTermo", livro)
            rpt.SetFormula("OrgaoCompetente", app.Escola.TipoOrgaoGestao)
            rpt.SetFormula("TipoDocumentoIdentificacao", tipodoc)
            rpt.DataDefinition.FormulaFields("IncluirRegistoParticipacao").Text = "'" & (dtRegistoParticipacao IsNot Nothing AndAlso dtRegistoParticipacao.Rows.Count > 0) & "'"

            rpt.SetFormula("CodigoDocumento", codigodoc)
            rpt.SetFormula("NumeroCertificado", numerodoc)
            rpt.SetFormula("PasseJovem", passeJovem)
            rpt.DataDefinition.FormulaFields("MostraAreasExperienciasDesenvolvidasPIT").Text = "'" & (Not String.IsNullOrWhiteSpace(areasExperienciasPIT)) & "'"
            rpt.SetFormula("DL54", isDL54)

            rpt.SetFormula("IsCEFTipo4", isCEFTipo4)
            rpt.SetFormula("TipoCurso", qualificacao)

            rpt.SetFormula("CodigoAreaEducacaoFormacao", ImpressaoCEFService.GetAreaFormacao(nomeCurso.PK_Curso, "(identificação do código e área de educação e formação)"))
            rpt.SetFormula("CompetenciasProfissionais", nomeCurso.Nome.Replace("Curso ", ""))

            ' Lets the template tell PDF from Word output. Font sizes are raised only after every
            ' value is set, just before export.
            rpt.DataDefinition.FormulaFields("IsPDF").Text = "'" & (tipo = DownloadContentType.PDF) & "'"
            IncreaseAllFontsSize(rpt, 0.5)
            If tipo = DownloadContentType.PDF Then

                pdfToBeReturned = rpt.ExportToStream(ExportFormatType.PortableDocFormat)

            ElseIf tipo = DownloadContentType.WORD Then

                pdfToBeReturned = rpt.ExportToStream(ExportFormatType.WordForWindows)

            End If

            rpt.Close()

        End Using


        Return pdfToBeReturned

    End Function

    ''' <summary>
    ''' Does nothing for an empty set. Duplicate ids are removed before the entities are resolved.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        If idsAlunos.HasItems Then
            ' Records the fields shown (birth date and identity document) together with the caller
            ' IP, view name and user entity captured in Print.
            Dim log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct().ToList()), New List(Of String) From {"Data de nascimento", "Doc. Ident"}, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub

End Class
