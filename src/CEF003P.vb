' Builds a partial certificate for the student selected in the session and delivers it as a PDF or
' Word file. A click runs Print, which checks that a student is selected and captures the data for
' the access log. It then opens a pre-print dialog whose choices come back through Imprime to
' GeraFicheiro. GeraFicheiro keeps the student's CEF enrolments that have a conclusion date,
' renders one Crystal report per enrolment through Imprime2022, and merges or zips the results
' into _pdf. That result is either downloaded or published on the bus, depending on _send, and
' then a log entry records which sensitive fields were shown. The file also declares CEF002E,
' which reconfigures the inherited CEF002 button.
Imports CrystalDecisions.Shared
Imports Gizmox.WebGUI.Forms
Imports InovarAlunos.Relatorios.Crystal
Imports InovarAlunos.Commons.CustomControls
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Qualificacao
Imports InovarServices.GLOBAL_
Imports MembershipRolesProfiles.RGPD

''' <summary>
''' The report-button contract lets this control run from a UI click, which downloads the file, or
''' from Print(send), which can publish the bytes instead.
''' </summary>
Public Class CEF003P
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Starts True so a plain click downloads the file. Print(send) overwrites it, and the new
    ''' value persists for later clicks on the same instance.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes from the last generation, whether a merged PDF, a single .doc or a zip. The
    ''' PDF property exposes them.
    ''' </summary>
    Dim _pdf As Byte()
    Dim _tipo As DownloadContentType
    ''' <summary>
    ''' Set in Print before the dialog opens and read later by SaveRGPDLog, so the log reflects the
    ''' user and address at the time of the click.
    ''' </summary>
    Dim _entUtilizador As RGPD_LOG_Entidade
    Dim _ip As String
    Dim _vista As String

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "CEF003P")
        ButtonToolTip = "Certificado Parcial"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' The long name is simply the tooltip text.
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed from ButtonText on each read. It becomes the download file name, the bus
            ' message name and part of _vista.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Shares the normal click flow. Only the delivery step in GeraFicheiro reads _send.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property
    ''' <summary>
    ''' Every ReportDataNeeded value starts False and only Aluno is switched on, so callers need to
    ''' supply just a selected student.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dicionario = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each need As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dicionario(need) = False
            Next

            ' Selects
            dicionario(ReportDataNeeded.Aluno) = True

            Return dicionario
        End Get
    End Property


    ''' <summary>
    ''' Validates the selection before showing the dialog. A session FK_Aluno of 0 means no student,
    ''' and nothing else runs.
    ''' </summary>
    Private Sub Print()
        Dim session = SessionHelper.GetFromSession()
        Dim pkAluno = session.Report.FK_Aluno
        If pkAluno = 0 Then
            MyMsg.W("Não selecionou o(a) aluno(a).")
            Return
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = UI.General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        ' The dialog calls Imprime with the user's choices of format, extension, header and Word
        ' model. The option tuple requests PDF/DOC output.
        PrePrint.Open(New Action(Of PrePrintDTO)(AddressOf Imprime), Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {True}))
    End Sub

    Private Sub Imprime(ByVal data As PrePrintDTO)
        ' The cursor is reset after GeraFicheiro. Its early Return warnings are normal returns, so
        ' the reset still happens.
        Me.Cursor = Cursors.WaitCursor

        Dim session = SessionHelper.GetFromSession()
        ' The student is read from the session again rather than passed from Print, so the value
        ' current when the dialog confirms is used.
        Dim pkAluno = session.Report.FK_Aluno

        GeraFicheiro(pkAluno, data.Formato, data.Extensao, data.ComCabecalho, data.IncluirRegistoParticipacao, data.ModeloWordAPartir2022)

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' All warnings end the run before anything is sent or logged, and nothing is partially
    ''' delivered.
    ''' </summary>
    Private Sub GeraFicheiro(ByVal pkAluno As Integer, ByVal tipo As DownloadContentType, ByVal extensao As String, ByVal comCabecalho As Boolean, incluirRegistoParticipacao As Boolean, modeloWordAPartir2022 As Boolean)
        Dim listPks = New MatriculasNovoLayoutService().DaListaPKMatriculasCEFEDataConclusaoDoAluno(pkAluno)
        If listPks.Count = 0 Then
            MyMsg.W("O(A) aluno(a) selecionado(a) não teve CEF.")
            Return
        End If

        ' Enrolments whose DataConclusao fails EData are ignored both here and in the loop below.
        ' At least one must pass for any output.
        If listPks.Where(Function(x) EData(x.DataConclusao)).Count = 0 Then
            MyMsg.W("O(A) aluno(a) selecionado(a) não tem data(s) de conclusão preenchidas.")
            Return
        End If

        Dim _pdfs As New List(Of IO.Stream)

        'Busca dados do aluno
        Dim _utilService As New GLOBAL_.UtilService()
        ' Identity data is loaded once and shared by every enrolment's certificate.
        Dim identAluno As New DALIDENT.IdentAluno(pkAluno)

        Dim _anoLetivoInteiro As Integer = SessionHelper.GetFromSession().AnoLectivo.Inteiro

        Dim _tipoDocAluno As String = _utilService.DaTipoIdentificacao(identAluno.Id_TipoDocIdent, False)
        Dim _validadeBI As String = ""
        If identAluno.ValidadeDocIdentHasValue Then _validadeBI = " válido até " & identAluno.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded


        ' Produces one certificate per dated enrolment, each with that enrolment's own conclusion
        ' date and class.
        For Each dadosMatriculaAlunoCEFParaImpressao As DALDTOs.DTODadosMatriculaAlunoCEFParaImpressao In listPks.Where(Function(x) EData(x.DataConclusao))
            Dim returnedList As List(Of Vocacional.DTOTodosModulosComNota) = ServiceCEF.GetTodosModulosAvaliadosCompTecnologica(dadosMatriculaAlunoCEFParaImpressao.PK_Matricula, True)
            ' Stops the whole run as soon as any enrolment has no evaluated technological modules,
            ' even if earlier enrolments already rendered.
            If returnedList Is Nothing OrElse Not returnedList.Any Then
                MyMsg.W("O(A) aluno(a) selecionado(a) não capitalizou nenhuma UFCD.")
                Return
            End If

            _pdfs.Add(Imprime2022(dadosMatriculaAlunoCEFParaImpressao.PK_Matricula,
                                      identAluno,
                                      _tipoDocAluno,
                                      identAluno.OutroDocIdent,
                                      dadosMatriculaAlunoCEFParaImpressao.DataConclusao,
                                      tipo,
                                      comCabecalho,
                                      incluirRegistoParticipacao,
                                      _anoLetivoInteiro,
                                      _validadeBI,
                                      dadosMatriculaAlunoCEFParaImpressao.PK_Turma))
        Next

        ' Imprime2022 returns Nothing when the format is neither PDF nor Word, so those entries
        ' are dropped before merging.
        _pdfs.RemoveAll(Function(pdf As IO.Stream) pdf Is Nothing)

        If tipo = DownloadContentType.PDF Then
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, _pdfs, False)
        ElseIf tipo = DownloadContentType.WORD Then
            ' With the newer Word model and exactly one certificate, the raw .doc is sent. Two
            ' enrolments, or the older model, give a zip of .doc entries under the dialog's
            ' extension.
            If modeloWordAPartir2022 AndAlso _pdfs.Count = 1 Then
                extensao = ".doc"
                _pdf = _pdfs.First.ToByteArray(8192)
            Else
                _pdf = Zip.CompressStreamsToByteArray(_pdfs, ".doc")
            End If
        End If

        If _send Then
            SendFile(_pdf, NomeReduzidoRelatorio & extensao, tipo)
        Else
            ' The bus message carries the same extension and content type as the download.
            Bus.Publish(Of EnsinoBasico.Msg.ImprimeRelatorio)(New EnsinoBasico.Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, extensao, tipo))
        End If

        ' Logging happens only after a successful send or publish, with the single student as the
        ' entity.
        Call SaveRGPDLog({pkAluno})
    End Sub

    ''' <summary>
    ''' Fills dtPCA with technological rows from one of two sources, either CEF 2013 modules or EFA
    ''' disciplines. It loads certificate fields from the matching habilitation record, sets the
    ''' report formulas and exports the result in the requested format.
    ''' </summary>
    Private Function Imprime2022(pkMatricula As Integer, ByVal aluno As DALIDENT.IdentAluno, ByVal tipodoc As String, ByVal doc As String, ByVal dataconclusao As String, ByVal tipo As DownloadContentType, ByVal comCabecalho As Boolean, incluirRegistoParticipacao As Boolean, anoLetivo As Integer, validadeBI As String, pkTurma As Integer) As IO.Stream
        Dim stream As IO.Stream = Nothing
        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()

        'Busca dados do aluno
        Dim alunoSrv = New InovarServices.EnsinoBasico.AlunoService()
        Dim _dict = alunoSrv.Get_DadosMoradaNaturalidade(aluno.Pk_IdentAluno)

        'Inicializacao
        Dim dto As New DTOReport

        Dim matriculaSrv As New MatriculaService()
        Dim MatriculaAluno As MatriculaService.MatriculaAlunoCurso

        MatriculaAluno = matriculaSrv.GetAlunoCurso(pkMatricula)
        ' niveis is indexed by NivelEnsino and says which level the enrolment belongs to. That
        ' choice decides which branch fills the table and the habilitation fields.
        Dim niveis = New TurmaServiceNovoLayout().VerificaNivelPelaMatricula(pkMatricula)

        Dim utilSrv As InovarServices.EnsinoBasico.UtilService = New InovarServices.EnsinoBasico.UtilService()

        Dim linhamatricula As New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
        ' These defaults reach the report unchanged when no habilitation record is found, so those
        ' formulas print empty.
        Dim folha As String = "", livro As String = "", codDocumento As String = "", numCertificado As String = "", passeJovem As String = "", AreasExperienciasDesenvolvidasPIT As String = "", dl54 As Boolean = False, linkCertificado As String = ""

        Dim mediaGlobalScEct As Integer = 0, notaEct As String = ""

        Dim avalGlobalValor, avalConhecValor, avalCompValor As Integer

        'Criar Datatable com os componentes
        Dim dtPCA As New DataTable
        ' The column order must match the positional Rows.Add calls in both branches below.
        dtPCA.Columns.Add("Pk_Disciplina", GetType(Integer))
        dtPCA.Columns.Add("Componente", GetType(String))
        dtPCA.Columns.Add("Disciplina", GetType(String))
        dtPCA.Columns.Add("Modulo", GetType(String))
        dtPCA.Columns.Add("CampoExtra1", GetType(String))
        dtPCA.Columns.Add("Classificacao", GetType(String))
        dtPCA.Columns.Add("Ordem", GetType(Integer))
        dtPCA.AcceptChanges()


        'Vemos se é Vocacional ou PCA
        If niveis(NivelEnsino.CursoEspecificoEducTecnologico2013) Then

            'Se for Vocacional

            'Preparacao do Sub-Relatorio do Vocacional
            Dim VocMatriculaService = New Vocacional.MatriculaService()
            Dim cursoSrv = New Vocacional.CursoService()

            ' Rows with Pk_Disciplina 502 are excluded here, as they are in the EFA branch.
            Dim dtVoc03 = New ImpressaoCEFService().ImprimeMapaCEF003E_2022(pkMatricula).SelectToDT("Pk_Disciplina <> 502")

            Dim pkDisciplina As Integer
            Dim pkMatrUnica As Integer
            Dim componente As String
            For Each row As DataRow In dtVoc03.Rows
                pkDisciplina = row.Try("Pk_Disciplina", CInt(0))
                ' Rows without a valid Fk_LinhaMatricula read as 0 and are skipped. Only the
                ' Tecnológica component is expanded into per-module rows.
                pkMatrUnica = row.Try("Fk_LinhaMatricula", CInt(0))
                componente = row.Try("Componente", "")

                If pkMatrUnica <> 0 Then

                    If componente = "Tecnológica" Then

                        Dim modulosAvaliacoes = VocMatriculaService.ListarModulosENotasDoAlunoEDisciplina(pkMatrUnica, False)

                        ' Only modules with an active situation are listed. A blank grade or "0"
                        ' is shown as "--".
                        For Each modAv As Vocacional.DTO.ModuloAlunoDisciplina In modulosAvaliacoes.Where(Function(x) x.FK_Situacao = FKSituacaoAvaliacao.Activa)
                            'Sem nota, coloca a linha a '--'.
                            If String.IsNullOrWhiteSpace(modAv.Nota) OrElse modAv.Nota = "0" Then modAv.Nota = "--"

                            Dim modVoc As String
                            Dim i As String

                            ' The label uses the module number when positive, otherwise the module
                            ' code. For example, number 3 with name M gives "3 - M".
                            modVoc = If(modAv.NumeroModuloVocacional > 0, modAv.NumeroModuloVocacional.ToString(), modAv.CodigoModulo) & " - " & modAv.ModuloVocacional
                            ' The module's hour load goes into CampoExtra1.
                            i = modAv.CargaHorariaModulo.ToString()

                            dtPCA.Rows.Add(pkDisciplina, componente, "", modVoc, i, modAv.Nota, modAv.OrdemModulo)

                        Next

                    End If

                End If
            Next

            If niveis(NivelEnsino.CursoCientificoHumanistico) Then
            End If

            ' The habilitation record is looked up by the student FK of the enrolment. When it
            ' IsNew, nothing is stored and every default is kept.
            Dim habilitacao = New DALIDENT.Habilitacoes3CicloCEF(DALIDENT.Habilitacoes3CicloCEF.Columns.Fk_Aluno, MatriculaAluno.fkAluno)

            If Not habilitacao.IsNew Then

                folha = habilitacao.Folha

                livro = habilitacao.Livro

                codDocumento = habilitacao.CodigoDocumentoCertificado

                numCertificado = habilitacao.NumeroDocumentoCertificado

                passeJovem = habilitacao.PasseJovemCertificado

                AreasExperienciasDesenvolvidasPIT = habilitacao.AreaExperienciasDesenvolvidasPIT

                dl54 = habilitacao.CertificadoDiplomaDL54

                linkCertificado = habilitacao.LinkCertificado

                Dim paf1 = habilitacao.Paf.ToString
                Dim ect1 = habilitacao.Ect.ToString
                notaEct = ect1

                mediaGlobalScEct = CInteger(habilitacao.MediaSociocultural)
                avalCompValor = CInteger(habilitacao.MediaCientifica)
                avalConhecValor = CInteger(habilitacao.MediaTecnologica)
                ' The practical component average is derived from the ECT and PAF values through
                ' the utility service.
                avalGlobalValor = utilSrv.DaMediaComponentePraticaCEF(CInteger(habilitacao.Ect), CInteger(habilitacao.Paf))
            End If

        ElseIf niveis(NivelEnsino.CursoEFA) Then

            'Se for PCAP (EFA) tem que se analisar se é um PCA-II (tem só cargas horárias + PAP) ou um PCAP-II com cargas horárias + PAP + ECT.

            'Buscar dados de Habilitações 3ºCiclo (PCAP-II 2022)
            Dim habilitationService = New Habilitacao.CEF_4eCFC()

            ' Looks up by student identity and the enrolment's year-in-class. A Nothing result
            ' leaves the table empty and keeps the defaults.
            Dim habilitacao = habilitationService.GetHabilitationComCargaHoraria(aluno.Pk_IdentAluno, linhamatricula.Fk_AnoNaTurma)

            If habilitacao IsNot Nothing Then

                folha = habilitacao.Folha

                livro = habilitacao.Livro

                codDocumento = habilitacao.CodigoDocumentoCertificado

                numCertificado = habilitacao.NumeroDocumentoCertificado

                passeJovem = habilitacao.PasseJovemCertificado

                AreasExperienciasDesenvolvidasPIT = habilitacao.AreasExperienciasDesenvolvidasPIT

                dl54 = habilitacao.CertificadoDiplomaDL54

                linkCertificado = habilitacao.LinkCertificado


                'Inicializacao de Variaveis
                Dim paf1 = habilitacao.PAF.ToString
                Dim ect1 = habilitacao.ECT.ToString

                'Preenchimento com valores existentes
                notaEct = ect1

                mediaGlobalScEct = CInteger(habilitacao.MediaSociocultural)
                avalCompValor = CInteger(habilitacao.MediaCientifica)
                avalConhecValor = CInteger(habilitacao.MediaTecnologica)
                avalGlobalValor = utilSrv.DaMediaComponentePraticaCEF(CInteger(habilitacao.ECT), CInteger(habilitacao.PAF))

                'Preenchimento da Linha referente á Avaliação de Conhecimentos (Técnica) no PCA
                For Each dr As Habilitacao.DTO.CEF_4eCFCNota In habilitacao.Disciplinas.Where(Function(x) x.FK_Disciplina <> 502)


                    If dr.Categoria = "Tecnológica" Then

                        'Sem nota, coloca a linha a '--'.
                        If String.IsNullOrWhiteSpace(dr.Nota) OrElse dr.Nota = "0" Then dr.Nota = "--"

                        ' A zero hour load prints as "--", and a blank or "0" grade does too.
                        Dim cargaHoraria As String = If(dr.CargaHoraria = 0, "--", dr.CargaHoraria.ToString)

                        dtPCA.Rows.Add(dr.FK_Disciplina, dr.Categoria, "", dr.Disciplina, cargaHoraria, dr.Nota, dr.Ordem)

                    End If

                Next


            End If

        End If

        'Calculo da Classificação Final.
        Dim classificacaoFinal = utilSrv.DaClassificacaoFinalCursoCEF(mediaGlobalScEct, avalCompValor, avalConhecValor, avalGlobalValor)
        Dim classificacaoFinalStr = If(classificacaoFinal < 3, 0, classificacaoFinal).ToString()

        'Vamos saber a turma (ano de frequência) para deteminar o diploma.
        Dim _curriculosService As New CurriculosService()
        Dim _cursoid As Integer = _curriculosService.DaCursoDaTurma(pkTurma)

        'POPH
        Dim _POPH As Boolean = (pkTurma <> 0 AndAlso New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(pkTurma))
        ' The helper combines the stored DL54 flag with the student and school year.
        Dim _DL54 As Boolean = CertificadosDiplomasReportsHelper.TemDL54(aluno.Pk_IdentAluno, anoLetivo, dl54)

        Using _objDsRpt = New CEF003_Certificado_2022_Parcial()

            ' Copying keeps the shared application logo table free of the added POPH column.
            Dim logotiposCrystal = appHelper.Logo.Copy()
            logotiposCrystal.Columns.Add("POPH", GetType(Byte()))
            logotiposCrystal.AcceptChanges()

            If _POPH Then
                ' Mudou para Fundo Social no POPH. Logotipo POPH : leitura da base da dados
                Dim imagensServices As New ImagensService()
                ' Only the first logo row receives the funding image.
                logotiposCrystal.Rows(0)("POPH") = imagensServices.DaLogotipoFundoSocialRelatoriosByte(1)
            End If

            Dim dtLogosCrystal = RedimensionaLogosCrystal(_objDsRpt, logotiposCrystal, 1.45, 4.6, 0, 0)


            'Alimentacao das Tabelas
            'Tabela 0 - Logótipos
            _objDsRpt.Database.Tables(0).SetDataSource(dtLogosCrystal)
            'Sub-relatório 1 com os componentes
            _objDsRpt.Subreports(1).Database.Tables(0).SetDataSource(dtPCA)


            ' The FCT hours come from the total ECT hours of this enrolment, and an empty or "0"
            ' ECT grade prints as "--".
            _objDsRpt.Subreports(1).SetFormula("CargaHorariaFCT", Vocacional.EstagioService.GetTotalHorasECT(linhamatricula.Pk_Matricula).ToString())
            _objDsRpt.Subreports(1).SetFormula("ClassificacaoFCT", If(String.IsNullOrWhiteSpace(notaEct) OrElse notaEct = "0", "--", notaEct))

            'Tabela 1 com o QRCode
            _objDsRpt.Database.Tables(1).SetDataSource(ImpressoesService.GetDTQRCode(linkCertificado))

            ' Subreport 0 receives the PIT text and DL54, and the main report also receives DL54
            ' further down.
            _objDsRpt.Subreports(0).SetFormula("AreasExperienciasDesenvolvidasPIT", AreasExperienciasDesenvolvidasPIT)

            _objDsRpt.Subreports(0).SetFormula("DL54", _DL54)
            ' Dates are formatted with dashes and then converted to slashes for printing.
            _objDsRpt.SetFormula("DataConclusaoCurso", dataconclusao.Replace("-", "/"))
            _objDsRpt.SetFormula("DataEmissao", Now.Date.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
            _objDsRpt.SetFormula("DataNascimento", aluno.Nascimento.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
            _objDsRpt.SetFormula("Escola", appHelper.Escola.NomeImpressao)
            _objDsRpt.SetFormula("EstabelecimentoEnsinoCurso", appHelper.Escola.NomeImpressao)
            _objDsRpt.SetFormula("Fls", folha)
            _objDsRpt.SetFormula("LocalEmissao", appHelper.Escola.LocalidadeImpressao)
            _objDsRpt.SetFormula("NomeTitular", aluno.Nome)
            _objDsRpt.SetFormula("NumeroDocumentoIdentificacao", aluno.OutroDocIdent)
            _objDsRpt.SetFormula("NumeroLivroTermo", livro)
            _objDsRpt.SetFormula("OrgaoCompetente", appHelper.Escola.TipoOrgaoGestao)

            _objDsRpt.SetFormula("TipoDocumentoIdentificacao", tipodoc)

            _objDsRpt.SetFormula("CodigoDocumento", codDocumento)
            _objDsRpt.SetFormula("NumeroCertificado", numCertificado)
            _objDsRpt.SetFormula("PasseJovem", passeJovem)

            ' VB turns the Boolean into "True" or "False", so the formula text becomes a quoted
            ' string literal that the report can test.
            _objDsRpt.DataDefinition.FormulaFields.Item("MostraAreasExperienciasDesenvolvidasPIT").Text = "'" & (Not String.IsNullOrWhiteSpace(AreasExperienciasDesenvolvidasPIT)) & "'"

            _objDsRpt.SetFormula("DL54", _DL54)

            ' The report learns whether it is being exported as a PDF through the same quoted
            ' True/False form.
            _objDsRpt.DataDefinition.FormulaFields.Item("IsPDF").Text = "'" & (tipo = DownloadContentType.PDF) & "'"

            'Crystal Reports workaround
            IncreaseAllFontsSize(_objDsRpt, 0.5)

            ' Only PDF and Word are exported. Any other format leaves stream as Nothing, and
            ' GeraFicheiro then drops it.
            If (tipo = DownloadContentType.PDF) Then
                stream = _objDsRpt.ExportToStream(ExportFormatType.PortableDocFormat)
            ElseIf (tipo = DownloadContentType.WORD) Then
                stream = _objDsRpt.ExportToStream(ExportFormatType.WordForWindows)
            End If

            ' The report is closed explicitly before the Using block disposes it.
            _objDsRpt.Close()
        End Using

        Return stream
    End Function

    ''' <summary>
    ''' Does nothing for an empty sequence and removes duplicate ids. It records birth date and
    ''' identity document as the sensitive fields shown, together with the IP, view and user
    ''' captured in Print.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        If idsAlunos.HasItems Then
            Dim camposAlterados = {
                "Data de nascimento",
                "Doc. Ident"
            }.ToList()
            Dim log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList), camposAlterados, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub

End Class

''' <summary>
''' A CEF002 button reconfigured as the school-certificate variant, with its own name and tooltip.
''' </summary>
Public Class CEF002E
    Inherits CEF002

    Public Sub New()
        MyBase.New()

        ' Set after MyBase.New, so these values replace anything the base constructor assigned.
        IsCertificadoEscolar = True

        ' The name is recomputed with this subclass's code, so NomeReduzido-style names follow the
        ' subclass.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "CEF002E")
        Me.ButtonToolTip = "Diploma de alunos com certificação escolar"
    End Sub
End Class
