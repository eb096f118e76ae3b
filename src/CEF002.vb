' Produces diploma documents for the student selected in the session's report context. A click
' runs the parameterless Print, which checks that a student is selected, captures the user entity,
' caller IP and view name for the data-access log, and then opens an options dialog. The dialog's
' callback, EscolheuOpcoes, runs GeraFicheiro. GeraFicheiro renders one report per CEF enrolment
' that has a completion date, using either the older layout (Imprime) or the 2022 layout
' (Imprime2022), and packs the results into _pdf. It then sends or publishes the bytes according
' to _send and saves a log entry recording access to the identity document.
Imports Caracterizacao
Imports InovarDal.DALIDENT
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.Application
Imports InovarServices.CrystalReportsExtensions
Imports MembershipRolesProfiles.RGPD
Imports System.IO
Imports InovarServices.EnsinoBasico
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarDal

Public Class CEF002
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Defaults to True, so a plain click sends the file to the user. Print(send) overwrites it,
    ''' and the value stays set for later generations on this instance.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes of the last generated output, which can be a merged PDF, a single .doc or a
    ''' zip of .doc files. The PDF property exposes it.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' These three values are captured in Print, before the dialog opens, and are read only later
    ''' by SaveRGPDLog, so generation relies on Print having run first.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    ''' <summary>
    ''' Must be set before Print runs. Print reads it to hide two dialog options, and GeraFicheiro
    ''' reads it to require the certificate situation and to force the 2022 layout.
    ''' </summary>
    Public IsCertificadoEscolar As Boolean = False

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ' The short report name comes from this text, because NomeReduzidoRelatorio passes
        ' ButtonText back through the same helper.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "CEF002")
        ButtonToolTip = "Diploma"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' Together with the short name, this forms the view name written to the data-access
            ' log.
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Runs the same path as a click, so the options dialog still opens and output appears only
    ''' after the user confirms.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so the button declares no education level.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every enum value is first set to False so the dictionary has a key for each one.
            ' Only Aluno is then set to True, which matches the FK_Aluno check in Print.
            Dim dic = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each data As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(data) = False
            Next data
            dic(ReportDataNeeded.Aluno) = True
            Return dic
        End Get
    End Property

    Private Sub Print()
        ' A FK_Aluno of 0 means no student is selected. The method warns and stops before any log
        ' state is captured or the dialog is shown.
        If (SessionHelper.GetFromSession.Report.FK_Aluno = 0) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.UI.General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio + " " + NomeExtensoRelatorio

        Dim f As New JOpcoesCEF002()
        f.EscondeModeloAPartir2022 = IsCertificadoEscolar
        f.EscondeNaoMostrarUltimos4Digitos = IsCertificadoEscolar
        ' Generation happens inside this callback when the user confirms, not after ShowDialog
        ' returns.
        f.Opcoes = AddressOf EscolheuOpcoes
        f.ShowDialog()
    End Sub

    Private Sub EscolheuOpcoes(data As PrePrintDTO)
        Me.Cursor = Cursors.WaitCursor

        ' The student key is read from the session again at callback time instead of being kept
        ' from Print.
        Me.GeraFicheiro(SessionHelper.GetFromSession.Report.FK_Aluno, data.Formato, data.Extensao, data.ComDigitosCC, data.ModeloWordAPartir2022)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub GeraFicheiro(pkAluno As Integer, tipo As DownloadContentType, extensao As String, comDigitosCC As Boolean, modeloWordAPartir2022 As Boolean)
        Dim cms As New MatriculasNovoLayoutService
        ' Each item supplies PK_Matricula, PK_Turma, DataConclusao, DataDiploma and
        ' TransitaExtenso, which are used below.
        Dim listaMatriculas = cms.DaListaPKMatriculasCEFEDataConclusaoDoAluno(pkAluno)

        If listaMatriculas.Count = 0 Then
            MyMsg.W("O(a) aluno(a) selecionado(a) não teve CEF.")
            Return
        End If
        ' Enrolments whose DataConclusao does not pass EData are excluded here and again in the
        ' loop, so at least one enrolment is processed.
        If listaMatriculas.Where(Function(x) x.DataConclusao.EData).Count = 0 Then
            MyMsg.W("O(a) aluno(a) selecionado(a) não tem data(s) de conclusão preenchidas.")
            Return
        End If

        'CertificadoEscolar
        If IsCertificadoEscolar AndAlso listaMatriculas.Where(Function(x) x.TransitaExtenso.ToLower() = "certificado escolar").Count = 0 Then
            ' Reached only in certificate mode. The check passes if any enrolment's
            ' TransitaExtenso, compared in lower case, equals "certificado escolar". Every dated
            ' enrolment is still generated, not only the matching ones.
            MyMsg.W("O(A) aluno(a) selecionado(a) não está com a situação Certificado Escolar.")
            Return
        End If

        Dim listStream As New List(Of Stream)
        Dim u As New InovarServices.GLOBAL_.UtilService
        Dim aluno As New IdentAluno(pkAluno)
        ' This is the text description of the identity document type that is printed next to the
        ' document number.
        Dim tipoDoc As String = u.DaTipoIdentificacao(aluno.Id_TipoDocIdent, False)
        Dim numeroDocumento = aluno.OutroDocIdent
        ' Only for document type 5 without the CC digits is the number passed through
        ' TryGetBIFromCC. This value reaches both the older layout and the 2022 layout.
        If (aluno.Id_TipoDocIdent = 5) AndAlso comDigitosCC = False Then
            numeroDocumento = Extensions.TryGetBIFromCC(aluno.OutroDocIdent)
        End If

        For Each matAluno In listaMatriculas.Where(Function(x) x.DataConclusao.EData)
            ' Certificate mode always uses the 2022 layout, even though the dialog hides the
            ' option that selects it.
            If modeloWordAPartir2022 OrElse IsCertificadoEscolar Then
                listStream.Add(Imprime2022(matAluno.PK_Matricula, aluno, tipoDoc, numeroDocumento, aluno.Data_Bi, matAluno.DataConclusao, matAluno.DataDiploma, tipo, matAluno.PK_Turma))
            Else
                listStream.Add(Imprime(matAluno.PK_Matricula, aluno.Nome, tipoDoc, numeroDocumento, aluno.Data_Bi, matAluno.DataConclusao, matAluno.DataDiploma, tipo))
            End If
        Next

        ' PDF output merges every stream into one file, whatever the count. For example, with two
        ' dated enrolments and 2022 Word output, the third branch produces a zip. In certificate
        ' mode, Word output goes to the zip branch even for a single stream, because
        ' modeloWordAPartir2022 is False there.
        If tipo = DownloadContentType.PDF Then
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, listStream, False)
        ElseIf (modeloWordAPartir2022 AndAlso listStream.Count = 1) Then
            ' The extension chosen in the dialog is replaced so that the single raw document is
            ' named .doc.
            extensao = ".doc"
            _pdf = listStream.First.ToByteArray(8192)
        Else
            ' Each zip entry is named with .doc, while the file name keeps the extension from the
            ' dialog.
            _pdf = Zip.CompressStreamsToByteArray(listStream, ".doc")
        End If

        If _send Then
            Me.SendFile(_pdf, NomeReduzidoRelatorio + extensao, tipo)
        Else
            ' Instead of sending the file, a message carrying the session id and the bytes is
            ' published so that another handler delivers it.
            Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(Me.SessionId, _pdf, NomeReduzidoRelatorio, extensao, tipo))
        End If

        'Guarda o Log de Tratamento de Dados Sensiveis
        SaveRGPDLog({pkAluno})
    End Sub

    Private Function Imprime(pkMatricula As Integer, nomeAluno As String, tipodoc As String, doc As String, validade As Date, dataconclusao As String, dataDiploma As String, tipo As DownloadContentType) As Stream
        Dim appHelper = ApplicationHelper.GetFromApplication()
        Dim resultado As Stream
        ' Certificate status here is read from the enrolment itself and is independent of the
        ' IsCertificadoEscolar flag.
        Dim alunoCertificadoEscolar As Boolean = (New MatriculaService).VerificaAlunoCertificadoEscolar(pkMatricula)

        Using report As New CEF002_Diploma

            ' If the diploma date does not pass EData, today's date is used for the printed date
            ' line.
            If dataDiploma.EData = False Then
                dataDiploma = Now.Date.To_ddmmyyyy_ZeroPadded
            End If

            report.DataDefinition.FormulaFields("Aluno").Text = nomeAluno.ToCrystal(True)
            report.DataDefinition.FormulaFields("Doc_Aluno").Text = tipodoc.ToCrystal(True)
            report.DataDefinition.FormulaFields("Num_Doc_Aluno").Text = doc.ToCrystal(True)
            report.DataDefinition.FormulaFields("Escola").Text = appHelper.Escola.NomeImpressao.ToCrystal(True)
            report.DataDefinition.FormulaFields("Titular_Orgao_Admn").Text = appHelper.Escola.NomeOrgaoGestao.ToCrystal(True)
            report.DataDefinition.FormulaFields("Cargo_Titular_Orgao_Admn").Text = appHelper.Escola.TipoOrgaoGestao.ToCrystal(True)
            report.DataDefinition.FormulaFields("CargoDireccao").Text = appHelper.Escola.TipoOrgaoGestao.ToCrystal(True)
            report.DataDefinition.FormulaFields("Localidade").Text = appHelper.Escola.LocalidadeImpressao.ToCrystal(True)
            report.DataDefinition.FormulaFields("DataImpresso").Text = Utils.ConstroiDataExtenso(dataDiploma.CData, False).ToCrystal(True)
            ' dataconclusao already passed EData in GeraFicheiro, so CDate receives a date string.
            ' This field shows the completion date, not the diploma date.
            report.DataDefinition.FormulaFields("DataDiploma").Text = CDate(dataconclusao).To_ddmmyyyy_ZeroPadded.ToCrystal(True)
            report.SetFormula("ECertificadoEscolar", alunoCertificadoEscolar)

            report.Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Logo)

            ' Each pair from the service fills the formula field with the same name as a quoted
            ' literal, with embedded quotes doubled and Nothing turned into empty text. For
            ' example, O'Neil becomes 'O''Neil'.
            For Each kvp As KeyValuePair(Of String, String) In (New ImpressaoCEFService).ImprimeMapaCEF002(pkMatricula)
                report.DataDefinition.FormulaFields(kvp.Key).Text = "'" + If(kvp.Value, "").Replace("'", "''") + "'"
            Next

            report.Subreports(0).Database.Tables(0).SetDataSource(appHelper.Logo)

            ' Formats other than PDF and Word leave the result as Nothing, and that Nothing is
            ' still added to the caller's list.
            resultado = Nothing

            If tipo = DownloadContentType.PDF Then
                resultado = report.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat)
            ElseIf tipo = DownloadContentType.Word Then
                resultado = report.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.WordForWindows)
            End If

            ' The report is closed before returning, and the caller uses the exported stream
            ' afterwards.
            report.Close()

            Return resultado
        End Using
    End Function

    Private Function Imprime2022(pkMatricula As Integer, aluno As IdentAluno, tipodoc As String, doc As String, validade As Date, dataconclusao As String, dataDiploma As String, tipo As DownloadContentType, pkTurma As Integer) As Stream
        Dim appHelper = ApplicationHelper.GetFromApplication()
        ' The academic year from the session is used only in the DL54 lookup below.
        Dim AnoLectivo = SessionHelper.GetFromSession.AnoLectivo.Inteiro
        Dim curso = New CurriculosService().DaCursoDaTurma(pkTurma)
        ' A turma key of 0 skips the funding lookup and treats the turma as not funded.
        Dim IsPOPH As Boolean = If(pkTurma = 0, False, New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(pkTurma))
        Dim matricula = New MatriculaService().GetAlunoCurso(pkMatricula)
        Dim niveiscurso = New TurmaServiceNovoLayout().VerificaNivelPelaMatricula(pkMatricula)
        Dim u As New UtilService
        Dim rec As New DALENSINOBASICO.Matricula(pkMatricula)
        Dim codigocurso = u.GetTipoTermoCEF(rec.Fk_Nivel)
        ' The code "4" is passed to the report both as this flag and as TipoCurso.
        Dim IsCEFTipo4 As Boolean = (codigocurso = "4")
        Dim folha As String = ""
        Dim livro As String = ""
        Dim codigodoc As String = ""
        Dim numerodiploma As String = ""
        Dim passejovem As String = ""
        Dim DL54 As Boolean = False
        Dim linkdiploma As String = ""
        Dim classFinal As String = ""

        Dim mediacientifica As Integer = 0
        Dim mediasociocultura As Integer = 0
        Dim mediatecnologica As Integer = 0
        Dim mediapraticapedatogica As Integer = 0

        ' Diploma data comes from the 3rd-cycle record, looked up by student, or from the CFC
        ' record, looked up by student and year in the turma. If neither level applies or no
        ' record exists, the strings stay empty and all four averages stay 0.
        If niveiscurso(NivelEnsino.CICLO_3) Then
            Dim mCEF = New Habilitacoes3CicloCEF(Habilitacoes3CicloCEF.Columns.Fk_Aluno, matricula.fkAluno)
            If mCEF.IsNew = False Then
                folha = mCEF.Folha
                livro = mCEF.Livro
                codigodoc = mCEF.CodigoDocumentoDiploma
                numerodiploma = mCEF.NumeroDocumentoDiploma
                passejovem = mCEF.PasseJovemDiploma
                DL54 = mCEF.CertificadoDiplomaDL54
                linkdiploma = mCEF.LinkDiploma

                mediasociocultura = CInteger(mCEF.MediaSociocultural)
                mediacientifica = CInteger(mCEF.MediaCientifica)
                mediatecnologica = CInteger(mCEF.MediaTecnologica)
                ' The practical-component average is derived from the Ect and Paf values rather
                ' than read directly.
                mediapraticapedatogica = u.DaMediaComponentePraticaCEF(CInteger(mCEF.Ect), CInteger(mCEF.Paf))
            End If
        ElseIf niveiscurso(NivelEnsino.CFC) Then
            Dim m = New Habilitacao.CEF_4eCFC().GetHabilitationComCargaHoraria(aluno.Pk_IdentAluno, rec.Fk_AnoNaTurma)
            If m Is Nothing = False Then
                folha = m.Folha
                livro = m.Livro
                codigodoc = m.CodigoDocumentoDiploma
                numerodiploma = m.NumeroDocumentoDiploma
                passejovem = m.PasseJovemDiploma
                DL54 = m.CertificadoDiplomaDL54
                linkdiploma = m.LinkDiploma

                mediasociocultura = CInteger(m.MediaSociocultural)
                mediacientifica = CInteger(m.MediaCientifica)
                mediatecnologica = CInteger(m.MediaTecnologica)
                mediapraticapedatogica = u.DaMediaComponentePraticaCEF(CInteger(m.ECT), CInteger(m.PAF))
            End If
        End If

        Dim classFinalNumero = u.DaClassificacaoFinalCursoCEF(mediasociocultura, mediacientifica, mediatecnologica, mediapraticapedatogica)
        ' Results below 3 are printed as "0". For example, 2 gives "0" and 4 gives "4". When no
        ' record was found, all four inputs are 0.
        classFinal = If(classFinalNumero < 3, 0, classFinalNumero).ToString()

        Using report As New CEF002_Diploma_2022
            If dataDiploma.EData = False Then
                dataDiploma = Now.Date.To_ddmmyyyy_ZeroPadded
            End If

            ' The copy lets the added POPH column be filled without changing the shared
            ' application logo table.
            Dim logo = appHelper.Logo.Copy()
            logo.Columns.Add("POPH", GetType(Byte()))
            logo.AcceptChanges()
            If IsPOPH Then
                ' Only the first logo row receives the funding image, and without funding the
                ' column stays empty.
                logo.Rows(0)("POPH") = New ImagensService().DaLogotipoFundoSocialRelatoriosByte(1)
            End If

            Dim dt = RedimensionaLogosCrystal(report, logo, 1.45, 4.6, 0, 0)

            report.Database.Tables(0).SetDataSource(dt)

            ' The QR code is built from the diploma link, which is empty when no record was found,
            ' and feeds the report's second table.
            Dim dtQRCode = ImpressoesService.GetDTQRCode(linkdiploma)
            report.Database.Tables(1).SetDataSource(dtQRCode)

            report.SetFormula("Curso", curso.Nome.Replace("Curso ", ""))
            report.SetFormula("ClassificacaoFinal", classFinal)
            ' Dashes are replaced with slashes, so 05-07-2023 prints as 05/07/2023. The same
            ' replacement is applied to the dates below.
            report.SetFormula("DataConclusaoCurso", dataconclusao.Replace("-", "/"))
            report.SetFormula("DataEmissao", Now.Date.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
            report.SetFormula("DataNascimento", aluno.Nascimento.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
            report.SetFormula("Escola", appHelper.Escola.NomeImpressao)
            report.SetFormula("EstabelecimentoEnsinoCurso", appHelper.Escola.NomeImpressao)
            report.SetFormula("Fls", folha)
            report.SetFormula("LocalEmissao", appHelper.Escola.LocalidadeImpressao)
            report.SetFormula("NomeTitular", aluno.Nome)
            report.SetFormula("NumeroDocumentoIdentificacao", doc)
            report.SetFormula("NumeroLivroTermo", livro)
            report.SetFormula("OrgaoCompetente", appHelper.Escola.TipoOrgaoGestao)
            report.SetFormula("TipoDocumentoIdentificacao", tipodoc)
            report.SetFormula("CodigoDocumento", codigodoc)
            report.SetFormula("NumeroDiploma", numerodiploma)
            report.SetFormula("PasseJovem", passejovem)
            ' The printed DL54 value comes from the helper, which combines the student, the
            ' academic year and the stored flag.
            report.SetFormula("DL54", CertificadosDiplomasReportsHelper.TemDL54(aluno.Pk_IdentAluno, AnoLectivo, DL54))
            report.SetFormula("IsPDF", tipo = DownloadContentType.PDF)
            report.SetFormula("IsCEFTipo4", IsCEFTipo4)
            report.SetFormula("TipoCurso", codigocurso)
            report.SetFormula("IsCertificadoEscolar", IsCertificadoEscolar)
            report.SetFormula("CodigoAreaEducacaoFormacao", ImpressaoCEFService.GetAreaFormacao(curso.PK_Curso, "(identificação do código e área de educação e formação)"))
            report.SetFormula("CompetenciasProfissionais", curso.Nome.Replace("Curso ", ""))

            ' Fonts are enlarged after all formulas are set and before export.
            IncreaseAllFontsSize(report, 0.5)

            Dim resultado As Stream = Nothing

            If tipo = DownloadContentType.PDF Then
                resultado = report.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat)
            ElseIf tipo = DownloadContentType.Word Then
                resultado = report.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.WordForWindows)
            End If

            report.Close()

            Return resultado
        End Using
    End Function

    ''' <summary>
    ''' An empty list writes nothing. Duplicate ids are removed, and the log records "Doc. Ident" as
    ''' the data accessed, together with the IP, view and user captured in Print.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        If idsAlunos.HasItems Then
            Dim novosDados As New List(Of String)({"Doc. Ident"})

            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct().ToList()), novosDados, _entUtilizador))
        End If
    End Sub
End Class
