' Three report buttons build Crystal Reports documents and either send them to the caller as a
' file or publish them on Bus. The choice depends on the `_send` flag that `Print(send)` sets
' before calling the private `Print`. CEF005 collects students from the session's report selection
' and checks each student's path per level. It renders one certificate per qualifying CEF level,
' merges them into one PDF or zips Word files, and then writes an RGPD log for the students
' printed. CEF006 needs a class and a teacher, asks for a date range in a dialog and exports an
' attendance map as PDF or Excel. CEF007 needs a class and publishes an evaluation sheet as PDF.
Imports InovarMais.Core
Imports InovarMais.Core.Classes
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Classes
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarServices.DALDTOs
Imports MembershipRolesProfiles.RGPD
Imports Relatorios.Alunos.EnsinoBasico

Public Class CEF005
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Read by Finish: True sends the file to the caller, False publishes it on Bus. It defaults to
    ''' True, so a plain button click sends the file.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Fixed in the constructor. When True, Print skips the options dialog and renders at once with
    ''' `_tipo` and `_extensao`, which are set by the three-argument Print overload.
    ''' </summary>
    Private _autoclicked As Boolean
    ''' <summary>
    ''' Bytes of the last finished output. Despite the property name, this holds a zip of Word files
    ''' when the chosen format is not PDF.
    ''' </summary>
    Private _pdf As Byte()
    Private _extensao As String
    Private _tipo As InovarMais.Core.Shared.DownloadContentType

#Region "Implementação de IHaveDadosSensiveis"
    ''' <summary>
    ''' Captured in Print on the request, but only used by SaveRGPDLog after rendering. Rendering
    ''' may run in an ASyncTask, so these values are kept in fields.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
#End Region
#Region "Implementação de IAmReportButton"
    ''' <summary>
    ''' `lpdf` collects one stream per rendered certificate across all students until Finish merges
    ''' them. `iDsAlunos` gets the student id once per certificate, so it can repeat an id;
    ''' SaveRGPDLog removes the repeats with Distinct.
    ''' </summary>
    Private lpdf As New List(Of IO.Stream)
    Private iDsAlunos As New List(Of Integer)
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New(ByVal autoclicked As Boolean)

        _autoclicked = autoclicked

        ' The button caption is computed from the report code "CEF005". NomeReduzidoRelatorio
        ' later feeds that caption back through the same helper.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "CEF005")
        ButtonToolTip = "Certidão Habilitação"

        ' A click runs the private Print, the same entry the public overloads reach after setting
        ' their flags.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed on every read. It is used as the file name prefix in Finish and as part
            ' of the RGPD view text.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Used with autoclicked buttons: `_tipo` and `_extensao` are copied into the PrePrintDTO that
    ''' Print builds. Without this overload, `_tipo` keeps its default value and `_extensao` stays
    ''' Nothing.
    ''' </summary>
    Public Sub Print(send As Boolean, tipo As DownloadContentType, extensao As String)
        _send = send
        _tipo = tipo
        _extensao = extensao
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Returns an empty array, unlike CEF006 and CEF007, which return the CEF level.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value gets a key set to False, so callers can index any
            ' value; only Aluno is then marked as needed.
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each prop As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(prop) = False
            Next

            ret(ReportDataNeeded.Aluno) = True

            Return ret
        End Get
    End Property

#End Region

    Private Sub Print()
        Dim session = SessionHelper.GetFromSession()
        ' The warning shows only when both selections are empty; one student or at least one
        ' enrolment is enough to continue.
        If session.Report.FK_Aluno = 0 AndAlso session.Report.Matriculas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        ' The user entity, caller IP and view text are captured here, before any rendering. The
        ' view text joins the short name, a space and the tooltip "Certidão Habilitação".
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        ' An autoclicked button renders and finishes synchronously, with no dialog. Otherwise
        ' PrePrint.Open offers PDF/DOC and a yes/no choice for the signature; the lambda stores
        ' that answer in AssinaturaPeloOrgaoGestao, and Imprime(PrePrintDTO) is the callback.
        If _autoclicked Then
            Dim render As New MyDTO
            render.PrePrintConfis = New PrePrintDTO : render.PrePrintConfis.Formato = _tipo : render.PrePrintConfis.Extensao = _extensao
            render.LocalidadeEscola = UtilsNewLayout.GetLocalidadeEscola()
            Imprime(render)
            Finish(render)
        Else
            PrePrint.Open(AddressOf Imprime,
                          Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
                          Tuple.Create(PrePrint.Opcao.SimNao, New Object() {"Assinatura pelo órgão de gestão", New Action(Of Boolean, PrePrintDTO)(Sub(x, opcoes) opcoes.AssinaturaPeloOrgaoGestao = x)}))
        End If
    End Sub

    ''' <summary>
    ''' Callback for the options dialog. It wraps the chosen options in a MyDTO and runs the
    ''' per-student rendering in an ASyncTask. Finish is the second action, so merging and sending
    ''' happen after all certificates are built.
    ''' </summary>
    Private Sub Imprime(data As PrePrintDTO)
        Dim render As New MyDTO
        render.PrePrintConfis = data : render.LocalidadeEscola = UtilsNewLayout.GetLocalidadeEscola()
        With New ASyncTask(300, "", Nothing)
            .Run(Sub() Imprime(render), Sub() Finish(render))
        End With
    End Sub

#Region "private overloads"
    Private Sub Imprime(data As MyDTO)
        ' Selected enrolments and the single selected student are merged. FK_Aluno is appended
        ' only when it is set and not already among the enrolment values.
        iDsAlunos.Clear()
        Dim alunos As List(Of Integer) = data.MySession.Report.Matriculas.Values.ToList()
        If data.MySession.Report.FK_Aluno <> 0 AndAlso Not alunos.Contains(data.MySession.Report.FK_Aluno) Then alunos.Add(data.MySession.Report.FK_Aluno)
        ' Students are processed in enrolment order, with FK_Aluno last if it was added. Each one
        ' can add zero to three streams.
        For Each fkAl As Integer In alunos
            Me.VeQualReportImprime(fkAl, data)
        Next
    End Sub

    Private Sub VeQualReportImprime(ByVal pkAluno As Integer, data As MyDTO)
        ' The dictionary must hold keys for 2nd cycle, 3rd cycle and Secundario, because indexing
        ' a missing key throws KeyNotFoundException.
        Dim dict As Dictionary(Of InovarServices.EnsinoBasico.NivelEnsino, DTOVerificaPercurso) = (New GLOBAL_.AlunoService).VerificaPercursoAluno(pkAluno)
        Dim percurso2Ciclo As DTOVerificaPercurso = dict(InovarServices.EnsinoBasico.NivelEnsino.NivelEnsinoBasico_2Ciclo)
        Dim percurso3Ciclo As DTOVerificaPercurso = dict(InovarServices.EnsinoBasico.NivelEnsino.NivelEnsinoBasico_3Ciclo)
        Dim percursoSec As DTOVerificaPercurso = dict(InovarServices.EnsinoBasico.NivelEnsino.Secundario)

        ' For each CEF level, the highest year key in FK_Anos drives both the eligibility check
        ' and the cycle name; for example, FK_Anos {12, 15} gives 15. Max throws if FK_Anos is
        ' empty.
        If percurso2Ciclo.IsCEF Then
            Dim fkAno = percurso2Ciclo.FK_Anos.Max
            Dim answer = (New ImpressoesServiceNovoLayout).VerificaSeImprimeCertidaoEQual(pkAluno, fkAno)
            ' Only Item1 of the answer decides whether the certificate is printed; the rest of the
            ' tuple is not read.
            If answer.Item1 Then
                Dim dt As DataTable = (New ImpressaoCEFService).ImprimirMapaCEF05_2Ciclo(pkAluno)
                ' An empty map yields no document, and the student is not recorded for the RGPD
                ' log at this level.
                If dt.Rows.Count > 0 Then
                    lpdf.Add(Imprime(pkAluno, dt, fkAno, data))
                    iDsAlunos.Add(pkAluno)
                End If
            End If
        End If

        ' Same steps for the 3rd cycle, using its own map query.
        If percurso3Ciclo.IsCEF Then
            Dim fkAno = percurso3Ciclo.FK_Anos.Max
            Dim answer = (New ImpressoesServiceNovoLayout).VerificaSeImprimeCertidaoEQual(pkAluno, fkAno)
            If answer.Item1 Then
                Dim dt As DataTable = (New ImpressaoCEFService).ImprimirMapaCEF05_3Ciclo(pkAluno)
                If dt.Rows.Count > 0 Then
                    lpdf.Add(Imprime(pkAluno, dt, fkAno, data))
                    iDsAlunos.Add(pkAluno)
                End If
            End If
        End If

        ' Same steps for Secundario, using the secondary map query.
        If percursoSec.IsCEF Then
            Dim fkAno = percursoSec.FK_Anos.Max
            Dim answer = (New ImpressoesServiceNovoLayout).VerificaSeImprimeCertidaoEQual(pkAluno, fkAno)
            If answer.Item1 Then
                Dim dt As DataTable = (New ImpressaoCEFService).ImprimirMapaCEF05_SEC(pkAluno)
                If dt.Rows.Count > 0 Then
                    lpdf.Add(Imprime(pkAluno, dt, fkAno, data))
                    iDsAlunos.Add(pkAluno)
                End If
            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Renders one certificate for a student and level from the map rows in `dt`. The stream it
    ''' returns is Nothing when the chosen format is neither doc nor pdf.
    ''' </summary>
    Private Function Imprime(pkAluno As Integer, ByVal dt As DataTable, ByVal fkAno As Integer, data As MyDTO) As IO.Stream
        Dim aluno = New InovarDal.DALIDENT.IdentAluno(pkAluno),
                utilService As New InovarServices.GLOBAL_.UtilService,
                dtoAluno = (New InovarServices.EnsinoBasico.AlunoService).Get_DadosMoradaNaturalidade(pkAluno),
                gestao As String = "", cargo As String = ""

        ' The signing role and name come from the management body when the dialog's yes/no was
        ' answered yes. Otherwise they come from the head of administrative services.
        If data.PrePrintConfis.AssinaturaPeloOrgaoGestao Then
            cargo = Trim(data.MyApp.Escola.TipoOrgaoGestao)
            gestao = Trim(data.MyApp.Escola.NomeOrgaoGestao)
        Else
            cargo = Trim(data.MyApp.Escola.TipoChefeServicosAdministrativos)
            gestao = Trim(data.MyApp.Escola.NomeChefeServicos)
        End If

        ' Subreport 0 is the header and subreport 1 the footer; both are filled from the shared
        ' DTO.
        Using rel As New CEF005_CertidaoCEF1Ano
            data.FillHeader(rel.Subreports(0))

            rel.SetFormula("ChefeSAE", gestao)
            rel.SetFormula("CargoServicosAdministrativos", cargo)
            rel.SetFormula("NomeEscola", data.MyApp.Escola.Nome)

            rel.SetFormula("NomeAluno", aluno.Nome)
            rel.SetFormula("NomePai", aluno.Pai)
            rel.SetFormula("NomeMae", aluno.Mae)
            rel.SetFormula("DataNascimento", aluno.Nascimento.To_ddmmyyyy_ZeroPadded)
            rel.SetFormula("Freguesia", dtoAluno.Naturalidade.Freguesia)
            rel.SetFormula("Concelho", dtoAluno.Naturalidade.Concelho)
            ' The locality is computed once per run in MyDTO and gets a trailing ", " here.
            rel.SetFormula("ConcelhoEscola", data.LocalidadeEscola & ", ")
            rel.SetFormula("NumProcAluno", CType(aluno.NumeroProcesso, String))

            rel.SetFormula("Estrangeiro", dtoAluno.Naturalidade.Estrangeiro)
            rel.SetFormula("Naturalidade", dtoAluno.Naturalidade.NaturalidadePais)

            ' Only the first row supplies these values; any later rows reach the report solely
            ' through SetDataSource.
            Dim multiFez As Boolean = dt.Rows(0)("FezNivelEnsinoTodo"),
                AnoLectivoConclusao As Integer = dt.Rows(0)("AnoLectivoConclusao"),
                ciclo As String = ""

            ' When the whole level was completed, the cycle name comes from the level of year
            ' `fkAno`. Otherwise it is the student's last level name from enrolments.
            If multiFez Then ciclo = (New InovarDal.DALMISI.NivelEnsino(New InovarDal.DALIDENT.NomeAnoEscolar(fkAno).Fk_NivelEnsino)).Designacao
            If Not multiFez Then ciclo = (New InovarServices.EnsinoBasico.MatriculasNovoLayoutService).DaUltimoNomeNivelEnsinoDoAluno(pkAluno, False)
            ' A missing or unreadable Media value becomes 0, which counts as no average below.
            Dim MediaFinal As Integer = InovarMais.Core.Extensions.Data.DataRows.Try(dt.Rows(0), "Media", 0)

            ' The text reads "concluiu" when the level was completed or the average is positive.
            ' For example, completed False with Media 14 gives "concluiu" and a Mencao of ",
            ' certificação escolar com 14 (" plus PorExtenso(14) plus ")".
            rel.SetFormula("Concluiu_Frequenta", If(multiFez OrElse MediaFinal > 0, "concluiu", "frequenta"))
            ' With a completed level and AnoLectivoConclusao 2019 the text is "no ano lectivo de
            ' 2019/2020". Otherwise it falls back to the session's current school-year text.
            rel.SetFormula("AnoLectivoConclusao", "no ano lectivo de " & If(multiFez And AnoLectivoConclusao > 0, CType(AnoLectivoConclusao, String) & "/" & CType(AnoLectivoConclusao + 1, String), data.MySession.AnoLectivo.Texto))
            rel.SetFormula("Ciclo", ciclo)
            rel.SetFormula("Mencao", If(multiFez OrElse MediaFinal > 0, ", certificação escolar com " & CType(MediaFinal, String) & " (" & utilService.PorExtenso(MediaFinal) & ")", ""))

            rel.Database.Tables(0).SetDataSource(dt)
            data.FillFooterCEF(rel.Subreports(1), Me.NomeReduzidoRelatorio)

            Dim documento As IO.Stream = Nothing
            ' Any format other than doc or pdf leaves `documento` as Nothing; Finish discards such
            ' streams.
            If data.PrePrintConfis.Formato = DownloadContentType.doc Then
                documento = rel.ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows)
            ElseIf data.PrePrintConfis.Formato = DownloadContentType.pdf Then
                documento = rel.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
            End If
            rel.Close()

            Return documento
        End Using
    End Function

    Private Sub Finish(data As MyDTO)
        ' Null streams are dropped first. If none remain, the user is warned and `_pdf` is
        ' cleared, and no RGPD log is written.
        lpdf.RemoveAll(Function(stream) stream Is Nothing)
        If lpdf.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            _pdf = Nothing
            Exit Sub
        End If
        ' A PDF run merges all streams into one document; any other format zips the streams as
        ' ".doc" entries.
        If data.PrePrintConfis.Formato = DownloadContentType.pdf Then
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, lpdf, False)
        Else
            _pdf = Zip.CompressStreamsToByteArray(lpdf, ".doc")
        End If

        If _send Then
            ' The file name is the short report name followed by the extension chosen in the
            ' options.
            Me.SendFile(_pdf, (Me.NomeReduzidoRelatorio & data.PrePrintConfis.Extensao), data.PrePrintConfis.Formato)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(MyBase.SessionId, _pdf, (Me.NomeReduzidoRelatorio), data.PrePrintConfis.Extensao, data.PrePrintConfis.Formato))
        End If
        ' The RGPD log is written only after the output has been sent or published, using the ids
        ' of students who got a certificate.
        UiExtensions.Clean(lpdf)
        SaveRGPDLog(iDsAlunos)
    End Sub

    Private Sub SaveRGPDLog(alunosIds As IEnumerable(Of Integer))
        If InovarServices.Extensions.HasItems(alunosIds) Then
            ' Birth date is the only field declared as sensitive in the log. The log's entities
            ' are built from the distinct student ids.
            Dim lCamposSensiveis As List(Of String) = (New String() {"Data de nascimento"}).ToList()
            RGPD_Helper.SaveRGPDLog(
                RGPD_Helper.BuildLog(
                    _ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(alunosIds.Distinct.ToList()), lCamposSensiveis, _entUtilizador))
        End If
    End Sub

    ''' <summary>
    ''' Adds the school locality to DTOReport. It is fetched once per run so that every certificate
    ''' reuses it.
    ''' </summary>
    Public Class MyDTO
        Inherits DTOReport

        Public Property LocalidadeEscola As String

    End Class

End Class

''' <summary>
''' Attendance report for one class and one teacher over a date range picked in a dialog, exported
''' as PDF or Excel.
''' </summary>
Public Class CEF006
    Inherits ButtonReport
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()


#Region "Implementação de IAmReportButton"
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "CEF006")
        ButtonToolTip = "Estágio em Contexto De Trabalho - Assiduidade"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoBasicoEspecial_CEF}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each prop As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(prop) = False
            Next

            ' Only Turma and Professor are marked as needed; every other ReportDataNeeded value is
            ' False.
            ret(ReportDataNeeded.Turma) = True
            ret(ReportDataNeeded.Professor) = True

            Return ret
        End Get
    End Property

#End Region

    Private Sub Print()
        Dim session = SessionHelper.GetFromSession
        ' The class is checked before the teacher, so only the first missing selection is
        ' reported.
        If session.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        If session.Report.FK_Professor = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouODocente)
            Exit Sub
        End If

        ' The dialog calls DatasEscolhidas with the chosen start date, end date and format;
        ' nothing is rendered until then.
        Dim d = New JDataInicioDataTermo With {.DatasEscolhidas = AddressOf DatasEscolhidas}
        d.PopulateForm("Assiduidade", "")
        d.ShowDialog()
    End Sub

    Private Sub DatasEscolhidas(inicio As Date, termo As Date, formato As InovarMais.Core.Shared.DownloadContentType)
        ' Rendering runs synchronously, with the wait cursor shown for its duration.
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        Dim session = SessionHelper.GetFromSession
        Imprime(session.Report.FK_Turma, session.Report.FK_Professor, inicio, termo, formato)
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

    Private Sub Imprime(pkTurma As Integer, pkProfessor As Integer, inicio As Date, termo As Date, formato As InovarMais.Core.Shared.DownloadContentType)
        Using dt As DataTable = (New InovarServices.EnsinoBasico.ImpressaoCEFService).GetMapaCEF006(pkTurma, pkProfessor, inicio, termo)
            ' An empty result warns and returns before `_pdf` is touched or anything is sent.
            If dt.Rows.Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
                Exit Sub
            End If

            Dim data As New DTOReport

            Using rel As New CEF006_Assiduidade
                data.FillHeader(rel.Subreports(0))

                ' Formula texts must be Crystal string literals. ToCrystal produces them, and
                ' DataDeXaY wraps its text in single quotes by hand, giving 'De dd/mm/yyyy até
                ' dd/mm/yyyy'.
                rel.DataDefinition.FormulaFields("AnoLectivo").Text = UiExtensions.ToCrystal(data.MySession.AnoLectivo.Texto, True)
                rel.DataDefinition.FormulaFields("DataDeXaY").Text = "'De " & inicio.To_ddmmyyyy_ZeroPadded() & " até " & termo.To_ddmmyyyy_ZeroPadded() & "'"
                rel.DataDefinition.FormulaFields("NomeTurma").Text = UiExtensions.ToCrystal((New InovarServices.EnsinoBasico.TurmaService).DaNomeTurmaComAno(pkTurma, True), True)

                rel.Database.Tables(0).SetDataSource(dt)
                data.FillFooterCEF(rel.Subreports(1), Me.NomeReduzidoRelatorio)

                ' PDF is chosen only for the pdf format; any other format exports to Excel. The
                ' stream is turned into the byte array kept in `_pdf`.
                _pdf = rel.ExportToStream(If(formato = DownloadContentType.pdf,
                            CrystalDecisions.Shared.ExportFormatType.PortableDocFormat,
                            CrystalDecisions.Shared.ExportFormatType.Excel)).ToByteArray(8192)
                rel.Close()
            End Using
        End Using
        If _send Then
            ' The sent file's extension matches the export: ".pdf" for PDF, ".xls" otherwise.
            Me.SendFile(_pdf, (Me.NomeReduzidoRelatorio & If(formato = DownloadContentType.pdf, ".pdf", ".xls")), formato)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(MyBase.SessionId, _pdf, (Me.NomeReduzidoRelatorio), ".pdf", DownloadContentType.pdf))
        End If
    End Sub
End Class

''' <summary>
''' Evaluation sheet for one class, always produced as PDF through Publish.
''' </summary>
Public Class CEF007
    Inherits ButtonReport
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()


#Region "Implementação de IAmReportButton"
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "CEF007")
        ButtonToolTip = "Pauta de Avaliações - Estágio em Contexto de Trabalho"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoBasicoEspecial_CEF}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each prop In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(prop) = False
            Next

            ' Only Turma is marked as needed here; the teacher is not required, unlike CEF006.
            ret(ReportDataNeeded.Turma) = True

            Return ret
        End Get
    End Property

#End Region

    Private Sub Print()
        Dim session = SessionHelper.GetFromSession
        If session.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        Call (New InovarServices.EnsinoBasico.TurmaService).Get_NumeroDeAnosTurmaCEFContem(session.Report.FK_Turma)

        ' The one-year layout is printed whenever a class is selected.
        ImprimeCEF1Ano(session.Report.FK_Turma)
    End Sub

#Region "private overloadsd"
    Private Sub ImprimeCEF1Ano(pkTurma As Integer)
        Dim anoLectivo As String = "", turma As String = ""
        Dim data As New DTOReport

        ' The school config flags for process numbering and alphabetical ordering are passed
        ' through to the map query.
        Using dt As DataTable = (New InovarServices.EnsinoBasico.ImpressaoCEFService).GetMapaCEF007(pkTurma, anoLectivo, turma, data.MyApp.Config.NumPautaTurmaProcesso, data.MyApp.Config.OrdenarPautaAlfabeticamente)
            If dt.Rows.Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
                ' Clears `_pdf` so that the PDF property does not return an earlier report's bytes
                ' after an empty result.
                _pdf = Nothing
                Exit Sub
            End If

            Dim curriculoService As New InovarServices.EnsinoBasico.CurriculosService

            Using rel As New CEF007_ECT_Pauta_Avaliacoes1Ano
                data.FillHeader(rel.Subreports(0))

                rel.DataDefinition.FormulaFields("AnoLectivo1").Text = UiExtensions.ToCrystal(anoLectivo, True)
                rel.DataDefinition.FormulaFields("Turma1").Text = UiExtensions.ToCrystal(turma, True)
                rel.DataDefinition.FormulaFields("Curso").Text = UiExtensions.ToCrystal(curriculoService.DaNomeCursoDaTurma(pkTurma), True)
                rel.DataDefinition.FormulaFields("CargoDireccao").Text = UiExtensions.ToCrystal(data.MyApp.Escola.TipoOrgaoGestao, True)

                rel.Database.Tables(0).SetDataSource(dt)
                data.FillFooterCEF(rel.Subreports(1), Me.NomeReduzidoRelatorio)

                ' Passing `_send` lets Publish apply the same send-or-publish choice as the other
                ' buttons, here with a fixed ".pdf" extension.
                Me.Publish(rel, _send, DownloadContentType.pdf, ".pdf", False)
            End Using
        End Using
    End Sub

#End Region

End Class
