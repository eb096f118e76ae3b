' Builds a diploma report page for each selected student with Crystal Reports and publishes the
' pages as one document, kept in the PDF property. An interactive click runs Print, which checks
' the session student and the latest enrolment, opens the pre-print dialog and continues in
' PrintOneFromSessionReport. PrintAsync takes a list of students and runs the same PrintMany path
' in a background task, without showing messages. PrintMany first stores the RGPD caller data
' once, then each student's page writes an access log that reuses it, and FinishPrinting publishes
' using the _send flag. Two small subclasses at the end only set names, flags and the teaching
' level on their base reports.
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports i9.Services.Reports.Ifrs
Imports InovarDal
Imports InovarServices.EnsinoBasico
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.CrystalReportsExtensions
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.[Shared]
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices.GLOBAL_
Imports System.IO
Imports i9.Services.AtividadesExtra
Imports MembershipRolesProfiles
Imports MembershipRolesProfiles.RGPD


Public Class EB221
    Inherits ButtonReport
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Defaults to True; Print(send) overwrites it, and FinishPrinting passes it to Publish, so a
    ''' later click reuses the last value set.
    ''' </summary>
    Private _send As Boolean = True
#Region "ctor"
    Public Sub New()
        ' The button text comes from the helper, which gets the type name and the report code.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(),
                                                                     "EB221")
        ButtonToolTip = "Diploma (3º Ciclo)"
        SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Nome do relatório por extenso
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Nome reduzido do relatório
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Derived from ButtonText, which the constructor already built with the same helper.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Entry point for external callers: stores the send flag and then runs the same checks and
    ''' dialog as a button click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

#Region "IAMReportButton"
    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Returns exactly one teaching level.
            Return {CType(4, InovarServices.EnsinoBasico.NivelEnsino)}
        End Get
    End Property

    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Starts with every enum value set to False so callers can index any ReportDataNeeded
            ' key without a missing-key error; only Turma and Aluno are then switched on.
            Dim needs = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needs(value) = False
            Next

            needs(ReportDataNeeded.Turma) = True
            needs(ReportDataNeeded.Aluno) = True

            Return needs
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Returns the TransitaAno flag of the student's most recent enrolment at the filtered level,
    ''' taken from the first row because rows are sorted by AnoLectivo descending. If there are no
    ''' rows, or the column has no usable value, the result is False and printing stops.
    ''' </summary>
    Private Function CanExecute(pkAluno As Integer) As Boolean
        Dim transitaAno = False
        Using tDT = DALENSINOBASICO.DB.Select(String.Format("DISTINCT {0} Fk_SituacaoDaMatricula",
                                                            DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula),
                                              String.Format("{0} TransitaAno",
                                                            DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno),
                                              DALENSINOBASICO.Turma.Columns.AnoLectivo).
                 From(DALENSINOBASICO.Matricula.Schema).
                 InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
                 InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                 Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).
                 And(DALENSINOBASICO.Matricula.Columns.Fk_Nivel).IsEqualTo(13).
                 OrderDesc(DALENSINOBASICO.Turma.Columns.AnoLectivo).ExecuteDataSet.Tables(0)
            If tDT.Rows.Count > 0 Then
                transitaAno = tDT.Rows(0).Try("TransitaAno", False)
            End If
        End Using
        Return transitaAno
    End Function

    Private Sub Print()
        ' A zero FK_Aluno means no student is selected in the session report, so a warning is
        ' shown and nothing is printed.
        If SessionHelper.GetFromSession.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If
        If Not CanExecute(SessionHelper.GetFromSession.Report.FK_Aluno) Then
            MyMsg.W("O(A) aluno(a) selecionado(a) ainda não completou o ciclo.")
            Return
        End If
        ' Opens the pre-print options with the PDF/DOC choice preset; the actual printing happens
        ' in the callback once the user confirms.
        PrePrint.Open(AddressOf PrintOneFromSessionReport, {Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {True})})
    End Sub

    Private Sub PrintOneFromSessionReport(prePrint As PrePrintDTO)
        ' The wait cursor covers the whole synchronous build and publish, and is reset to the
        ' default at the end.
        Me.Cursor = Cursors.WaitCursor
        Dim dto As New DTOReport
        dto.PrePrintConfis = prePrint
        ' Passes showErrors True, so a student who fails validation gets a visible warning on this
        ' interactive path.
        PrintMany({SessionHelper.GetFromSession.Report.FK_Aluno}.ToList(), dto, True)
        HideWarningMessage()
        FinishPrinting(prePrint)
        Me.Cursor = Cursors.Default
    End Sub

    Dim _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Exportação assíncrona da impressão de dados de alunos. O resultado é um pdf c o relatório de todos estes alunos
    ''' </summary>
    ''' <param name="idsAlunos">Os Alunos a incluir no relatório resultante</param>
    ''' <param name="prePrint">Config</param>
    Public Sub PrintAsync(idsAlunos As List(Of Integer), prePrint As PrePrintDTO)
        ShowWarningMessage()
        Dim dto As New DTOReport
        dto.PrePrintConfis = prePrint
        ' The first delegate builds all pages with errors suppressed; the second publishes them
        ' once the work has ended.
        Call New ASyncTask(300, "", Nothing).Run(
            Sub()
                PrintMany(idsAlunos, dto, False)
            End Sub,
            Sub()
                FinishPrinting(prePrint)
            End Sub
        )
    End Sub

    Private Sub PrintMany(idsAlunos As List(Of Integer), dto As DTOReport, showErrors As Boolean)

        ' Must run before the loop, because SaveRGPDLog reads the user entity, IP and view that
        ' this sets.
        SetDadosRGPD()

        ' The social fund logo is loaded once per batch and handed to every student's page.
        Dim fundoSocialLogo = New ImagensService().DaLogotipoFundoSocialRelatoriosByte(1)
        For Each id As Integer In idsAlunos
            AddPageReportPorAluno(id, dto, showErrors, fundoSocialLogo)
        Next
    End Sub

    ''' <summary>
    ''' Checks run in order: a missing record or a zero PK gives the "no habilitações" message, a
    ''' zero FK_Curriculo gives the problem message, and only then is the record returned as valid.
    ''' </summary>
    Private Function CheckCanPrintAndGetHAbilitacao(idAluno As Integer) As ValidationResult(Of DTOHabilitacoes3Ciclo)
        Dim hab = New InovarServices.GLOBAL_.AlunoService().DaHabilitacoesAluno3Ciclo(idAluno)
        If hab Is Nothing OrElse hab.PK_Habilitacao3Ciclo = 0 Then
            Return ValidationResult(Of DTOHabilitacoes3Ciclo).NotValidResult($"O(a) aluno(a) selecionado(a) não tem habilitações.", Nothing)
        ElseIf hab.FK_Curriculo = 0 Then
            Return ValidationResult(Of DTOHabilitacoes3Ciclo).NotValidResult($"Existe um problema na habilitação do(a) aluno(a) selecionado(a).", Nothing)
        Else
            Return ValidationResult(Of DTOHabilitacoes3Ciclo).ValidResult(hab)
        End If
    End Function

    Private Sub AddPageReportPorAluno(idAluno As Integer,
                                      configDTO As DTOReport,
                                      showErrors As Boolean,
                                      fundoSocialLogo As Byte())

        ' Every student's page uses the 2022 layout.
        GetReportPorAluno2022(idAluno, configDTO, showErrors, fundoSocialLogo)
    End Sub
    Private Sub GetReportPorAluno2022(idAluno As Integer,
                                      configDTO As DTOReport,
                                      showErrors As Boolean,
                                      fundoSocialLogo As Byte())
        Dim _AlunoService As InovarServices.GLOBAL_.AlunoService = New InovarServices.GLOBAL_.AlunoService
        Dim utilService As New InovarServices.GLOBAL_.UtilService

        Dim hab = CheckCanPrintAndGetHAbilitacao(idAluno)
        Dim habilitacoes3Ciclo = hab.ResultObject

        ' An invalid student is skipped with a plain Return, so the batch goes on to the next id;
        ' the message shows only when showErrors is True.
        If Not hab.IsValid Then
            If showErrors Then
                MyMsg.W(hab.Message)
            End If
            Return
        End If

        Dim aluno = New DALIDENT.IdentAluno(idAluno)

        '2022
        Dim tiposDocumento = utilService.DaTiposIdentificacaoParaImpressao()
        Dim EBService As New CurriculosServiceNovoLayout
        Dim curso = EBService.GetNomeCurso(habilitacoes3Ciclo.FK_Curriculo)
        Dim dataCursoConcluido As Date
        ' The diploma date is used only if it parses as a date and is not 1900-01-01; otherwise
        ' dataCursoConcluido keeps Date's default value, which is what gets formatted below.
        If IsDate(habilitacoes3Ciclo.Data_Diploma) AndAlso CData(habilitacoes3Ciclo.Data_Diploma) <> New Date(1900, 1, 1) Then
            dataCursoConcluido = habilitacoes3Ciclo.Data_Diploma
        End If

        Dim _app = configDTO.MyApp

        Dim notaMedia As Double = habilitacoes3Ciclo.Nota_Media

        ' A zero result means no class was found, and the short-circuit then skips the POPH
        ' funding lookup.
        Dim ultimaTurmaAnoEscolar = MatriculaService.GetUltimaTurmaAlunoAnoEscolar(idAluno, 13)
        Dim turmaIsPOPH = ultimaTurmaAnoEscolar <> 0 AndAlso New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(ultimaTurmaAnoEscolar)

        Dim numeroIdentificacao = ""
        ' The full document number is printed when the option to include CC digits is on, or when
        ' the document type is not 5; otherwise the number is passed through TryGetBIFromCC.
        If configDTO.PrePrintConfis.ComDigitosCC OrElse aluno.Id_TipoDocIdent <> 5 Then
            numeroIdentificacao = aluno.OutroDocIdent
        Else
            numeroIdentificacao = aluno.OutroDocIdent.TryGetBIFromCC()
        End If

        Using rpt As New EB221_Diploma3Ciclo_2022
            ' Shows the numeric average followed by its spelled-out form in parentheses.
            rpt.SetFormula(Of String)("ClassificacaoFinal", notaMedia & " (" & utilService.DaNotaPorExtenso(notaMedia) & ")")
            ' Removes the word "Curso" from the course name, e.g. "Curso Básico" becomes " Básico"
            ' with its leading space kept; Replace is case-sensitive.
            rpt.SetFormula(Of String)("Curso", curso.Replace("Curso", ""))
            ' Turns the hyphen separators of the zero-padded date into slashes, so all dates on
            ' the diploma use the same format.
            rpt.SetFormula(Of String)("DataConclusaoCurso", dataCursoConcluido.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
            rpt.SetFormula(Of String)("DataEmissao", Now.Date.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
            rpt.SetFormula(Of String)("DataNascimento", aluno.Nascimento.To_ddmmyyyy_ZeroPadded.Replace("-", "/"))
            rpt.SetFormula(Of String)("Escola", _app.Escola.Nome.ToUpper())
            rpt.SetFormula(Of String)("EstabelecimentoEnsinoCurso", _app.Escola.NomeImpressao)
            rpt.SetFormula(Of String)("Fls", habilitacoes3Ciclo.Folha.IfZeroReturnEmpty())
            rpt.SetFormula(Of String)("LocalEmissao", _app.Escola.LocalidadeImpressao)
            rpt.SetFormula(Of String)("NomeTitular", aluno.Nome)
            rpt.SetFormula(Of String)("NumeroDocumentoIdentificacao", numeroIdentificacao)
            rpt.SetFormula(Of String)("NumeroLivroTermo", habilitacoes3Ciclo.Livro.IfZeroReturnEmpty())
            rpt.SetFormula(Of String)("OrgaoCompetente", _app.Escola.TipoOrgaoGestao)
            ' Looks up the document type name by its id and falls back to Nothing when the id is
            ' not in the lookup.
            rpt.SetFormula(Of String)("TipoDocumentoIdentificacao", tiposDocumento.Try(aluno.Id_TipoDocIdent, Nothing))
            rpt.SetFormula(Of String)("CodigoDocumento", habilitacoes3Ciclo.CodigoDocumentoDiploma)
            rpt.SetFormula(Of String)("NumeroDiploma", habilitacoes3Ciclo.NumeroDocumentoDiploma)
            rpt.SetFormula(Of String)("PasseJovem", habilitacoes3Ciclo.PasseJovemDiploma)


            'PERITAGEM IFRS
            rpt.DataDefinition.FormulaFields("IsPDF").Text = "'" & (configDTO.PrePrintConfis.Formato = DownloadContentType.PDF) & "'"

            ' The DL54 flag depends on the student, the 9th-year school year converted to an
            ' integer, and the habilitação's own DL54 field.
            rpt.SetFormula("DL54", CertificadosDiplomasReportsHelper.TemDL54(idAluno, CInteger(habilitacoes3Ciclo.AnoLectivo9_Ano), habilitacoes3Ciclo.CertificadoDiplomaDL54))
            If MacauService.IsMacau() Then
                rpt.SetFormula(Of String)("Portaria", MacauService.Portaria_CertificadoDiploma)
            End If

            ' Works on a copy, so adding the POPH column does not change the shared logo table in
            ' configDTO.MyApp.
            Dim dt = _app.Logo.Copy()
            dt.Columns.Add("POPH", GetType(Byte()))
            dt.AcceptChanges()
            'ATENÇÂO A ORDEM DOS NOMES DAS LINHAS TEM DE SER A MESMA DOS PARÂMETROS DE CADA RELATÓRIO (certificados, diplomas, diplomas complementares, etc)
            'áreas medidas encostando à esquerda, com diploma dobrado
            If turmaIsPOPH Then dt.Rows(0)("POPH") = fundoSocialLogo

            Dim dtLogo = RedimensionaLogosCrystal(rpt, dt, 1.45, 4.6, 0, 0)

            ' The table indexes follow the report's data sources: table 0 gets the logos and table
            ' 1 gets the QR code built from the diploma link.
            rpt.Database.Tables(0).SetDataSource(dtLogo)

            Dim dtQRCode = ImpressoesService.GetDTQRCode(habilitacoes3Ciclo.LinkDiploma)
            rpt.Database.Tables(1).SetDataSource(dtQRCode)

            ' Records that this student's identification document was shown, using the caller data
            ' stored by SetDadosRGPD.
            SaveRGPDLog(aluno)
            IncreaseAllFontsSize(rpt, 0.5)
            ' Each page is named from the short report name and the student's process number, e.g.
            ' "{NomeReduzido}_{NumeroProcesso}".
            AddPage(rpt, configDTO.PrePrintConfis.Formato, $"{Me.NomeReduzidoRelatorio}_{aluno.NumeroProcesso}")
        End Using
    End Sub

    Dim _entUtilizador As RGPD_LOG_Entidade
    Dim _ip As String
    Dim _vista As String
    Private Sub SetDadosRGPD()
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio
    End Sub


    Private Sub SaveRGPDLog(aluno As DALIDENT.IdentAluno)
        ' Students that are Nothing or not yet saved get no RGPD log entry.
        If aluno Is Nothing OrElse aluno.IsNew Then Return
        Dim camposLog = {"Doc. Ident"}.ToList()
        Dim e = InovarServices.RGPD_Helper.BuildEntidadeFromAluno(aluno)
        Dim log = RGPD_Helper.BuildLog(_ip, _vista, e, camposLog, _entUtilizador)
        RGPD_Helper.SaveRGPDLog(log)
    End Sub

    Private Sub FinishPrinting(prePrint As PrePrintDTO)
        ' Publishes all pages added so far, and the result is what the PDF property returns.
        _pdf = Publish(_send, prePrint, True)
    End Sub

#End Region

End Class

''' <summary>
''' Reuses EB220 with its own name and tooltip and with Intercalares switched on, for the interim
''' export.
''' </summary>
Public Class EB220a
    Inherits EB220

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(),
                                                                        "EB220a")
        ButtonToolTip = "Pauta intercalar de domínios e parâmetros (exportação para excel)"

        Me.Intercalares = True

    End Sub


End Class

''' <summary>
''' Reuses EB152 with CEF mode on, and overrides the teaching levels to a single one.
''' </summary>
Public Class EB152b
    Inherits EB152

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(),
                                                                        "EB152b")
        ButtonToolTip = "Pauta de Avaliação Periódica"
        Me.IsCEF = True

    End Sub

    Public Overrides ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino()
        Get
            Return {CType(63, InovarServices.EnsinoBasico.NivelEnsino)}
        End Get
    End Property
End Class
