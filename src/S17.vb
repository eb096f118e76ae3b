Imports CrystalDecisions.CrystalReports.Engine
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoSecundario
Imports InovarServices.GLOBAL_
Imports InovarServices.CrystalReportsExtensions
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs
Imports InovarServices
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports InovarDal
Imports MembershipRolesProfiles.RGPD


''' <summary>
''' The secondary-course certificate, printed in the background for a list of students (the bulk
''' dialog JCertificadosSecundarioMassa holds it, hidden): one page per student who completed the
''' course, with the course's subjects and grades, and the access to identity data logged for each
''' student printed.
''' </summary>
Public Class S17 : Inherits ButtonReport : Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Whether Publish sends the finished document: True unless Print(send) set it first; the
    ''' second action in PrintAsync reads it, so a direct call to PrintAsync uses whatever the last
    ''' Print(send) left.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Set only by the second action that PrintAsync gives ASyncTask, from Publish's return;
    ''' Nothing before that action has run.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' The RGPD context (user entity, caller IP, view text) is set once per PrintMany by
    ''' SetDadosRGPD and shared by every student's log in that run.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ' The button's text goes through the report-name helper with the base ToString and the
        ' fixed code "S17".
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), "S17")
        ButtonToolTip = "Certificado"
        SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "INTERFACE"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed on each read from the current ButtonText, which the constructor already
            ' built through the same helper.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the send flag before the parameterless Print runs, so the flag is in place when
    ''' PrintAsync's publish step reads it.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array: the button lists no teaching level.
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value gets an entry set to False, then only Aluno is turned
            ' on, so callers can index any value without a missing key.
            Dim r = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each v As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                r(v) = False
            Next
            r(ReportDataNeeded.Aluno) = True
            Return r
        End Get
    End Property

#End Region

    Private Sub Print()
        ' 0 means no student is selected in the session report.
        If (SessionHelper.GetFromSession().Report.FK_Aluno = 0) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If
        ' The dialog calls PrintOneFromSessionReport with its choices; PDF_DOC is the option given
        ' for the output formats.
        PrePrint.Open(AddressOf PrintOneFromSessionReport, PrePrint.Opcao.PDF_DOC)
    End Sub

    Private Sub PrintOneFromSessionReport(prePrint As PrePrintDTO)
        ' The single session student goes through the same list path as the bulk dialog, so one
        ' student and many print alike.
        PrintAsync({SessionHelper.GetFromSession().Report.FK_Aluno}.ToList(), prePrint)
    End Sub

    Public Sub PrintAsync(idsAlunos As List(Of Integer), prePrint As PrePrintDTO)
        ' The warning shows before the task is started, once per call and not per student.
        ShowWarningMessage()
        Dim config As DTOReport = New DTOReport
        ' Only the dialog's choices are set here; the school data read later through
        ' configDTO.MyApp comes from the DTOReport itself.
        config.PrePrintConfis = prePrint
        Call New ASyncTask(300, "", Nothing).Run(Sub()
                                                     ' Students who did not complete the course are skipped and
                                                     ' the rest of the list still prints.
                                                     PrintMany(idsAlunos, config)
                                                 End Sub,
                                                 Sub()
                                                     ' Runs after PrintMany has added every page: one
                                                     ' Publish for the whole list, with the stored send
                                                     ' flag.
                                                     _pdf = Publish(_send, prePrint, True)
                                                 End Sub)
    End Sub

    Private Sub PrintMany(idsAlunos As List(Of Integer), dto As DTOReport)
        ' Captured once before the loop so that every log in this run shares the same user, IP and
        ' view text.
        SetDadosRGPD()
        ' Loaded once (argument 1) for the whole list; each page puts it in only when its class is
        ' POPH-financed.
        Dim fundoSocialLogo As Byte() = New ImagensService().DaLogotipoFundoSocialRelatoriosByte(1)
        For Each ida In idsAlunos
            AddPageReportPorAluno(ida, dto, fundoSocialLogo)
        Next
    End Sub

    Private Sub AddPageReportPorAluno(idAluno As Integer, configDTO As DTOReport, fundoSocialLogo As Byte())
        ' The student's active qualification, complete (final average and 12th-year school year), as
        ' the diploma S02 asks.
        Dim habilitacoes = DALIDENT.DB.Select.From(HabilitacoesSecundario.Schema).Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno).And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of HabilitacoesSecundario)()
        ' A student with no active secondary qualification gets no page and no RGPD log.
        If habilitacoes Is Nothing Then Return
        Dim DTOHab = New GLOBAL_.AlunoService().DaHabilitacoesSecundario(idAluno, habilitacoes.Fk_Curriculo)
        ' Incomplete course: no DTO, a final average with EF of 0, or a blank 12th-year school
        ' year skips the student before any identity data is read.
        If DTOHab Is Nothing OrElse DTOHab.Nota_MediaComEF = 0 OrElse String.IsNullOrWhiteSpace(DTOHab.AnoLectivo12_Ano) Then Return

        Dim ident As New IdentAluno(idAluno)
        Dim uService As New InovarServices.EnsinoBasico.UtilService
        Dim tiposDoc = uService.DaTiposIdentificacaoParaImpressao()
        Dim bCurso As Curso = New Curso(DTOHab.FK_Curriculo)

        Dim DataCur As Date
        ' DataCur keeps the default Date value unless Data_Diploma parses as a date other than
        ' 1900-01-01, the value treated as no diploma date.
        If IsDate(DTOHab.Data_Diploma) AndAlso Utils.CData(DTOHab.Data_Diploma) <> New Date(1900, 1, 1) Then DataCur = CDate(DTOHab.Data_Diploma)

        With configDTO.MyApp
            ' The final classification by the diploma's rule.
            Dim ClassificacaoFinal = DTOHab.NotaMediaSemEF
            If ClassificacaoFinal = 0 Then ClassificacaoFinal = DTOHab.Nota_MediaComEF
            If bCurso.Codigo_Interno >= 635 AndAlso Not DTOHab.PAFC Then
                ClassificacaoFinal = DTOHab.Nota_MediaComEF
            ElseIf DTOHab.PAFC Then
                ClassificacaoFinal = If(DTOHab.Nota_MediaComEF > DTOHab.NotaMediaSemEF, DTOHab.Nota_MediaComEF, DTOHab.NotaMediaSemEF)
            End If

            ' The student's classes, newest school year first, so row 0 is the most recent class.
            Dim DTTurmas As DataTable = DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(ident.Pk_IdentAluno).OrderDesc(Turma.Columns.AnoLectivo).ExecuteDataSet().Tables(0)
            Dim financiadoPOPH As Boolean = False
            If DTTurmas.Rows.Count > 0 Then
                ' Only the most recent class decides POPH financing; DataRows.Try yields 0 when
                ' the key cannot be read.
                financiadoPOPH = New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(DataRows.Try(DTTurmas.Rows(0), Turma.Columns.Pk_Turma, 0))
            End If

            Dim IdenificacaoTipoDocIdent As String = ""
            ' The document number prints as stored when the dialog asks for the CC digits or the
            ' type is not 5; otherwise it goes through TryGetBIFromCC.
            If (configDTO.PrePrintConfis.ComDigitosCC OrElse ident.Id_TipoDocIdent <> 5) Then
                IdenificacaoTipoDocIdent = ident.OutroDocIdent
            Else
                IdenificacaoTipoDocIdent = ident.OutroDocIdent.TryGetBIFromCC
            End If

            ' The subjects of the qualification with their component and grades.
            Dim dtDisciplinas As DataTable = New EnsinoSecundario.ImpressoesService().ImprimirMapa001Complemento(DTOHab)
            ' The records of participation of the secondary years, when the dialog asks for them.
            Dim dtRegistoParticipacao As DataTable = Nothing
            If configDTO.PrePrintConfis.IncluirRegistoParticipacao Then
                ' Only the secondary level is asked for, with the school's professional flag, the
                ' professional school's name and its curricular-year setting.
                dtRegistoParticipacao = InovarServices.EnsinoBasico.ImpressoesService.GetDTRegistoParticipacao(idAluno, .Config.TemProfissional, .Escola_Profissional.Nome, .Config_profissional.AnoCurricular123, True, {CInt(NivelEnsino.secundario)}.ToList())
            End If

            Using certificado As New SEC017_Certificado
                ' A copy, so that adding the POPH column does not change the shared MyApp.Logo
                ' table used by other reports.
                Dim logoCopia = .Logo.Copy()
                logoCopia.Columns.Add("POPH", GetType(Byte()))
                logoCopia.AcceptChanges()
                ' The POPH cell is filled on row 0 only when financed; otherwise it stays empty
                ' and the logo does not reach the report.
                If (financiadoPOPH) Then logoCopia.Rows(0)("POPH") = fundoSocialLogo
                certificado.Database.Tables(0).SetDataSource(RedimensionaLogosCrystal(certificado, logoCopia, 1.45, 4.6, 0, 0))

                certificado.Subreports(0).Database.Tables(0).SetDataSource(dtDisciplinas)
                Dim comRegisto = dtRegistoParticipacao IsNot Nothing AndAlso dtRegistoParticipacao.Rows.Count > 0
                ' Subreport 1 gets data only when there are rows; the formula below tells the
                ' report whether to show it.
                If comRegisto Then certificado.Subreports(1).Database.Tables(0).SetDataSource(dtRegistoParticipacao)
                ' VB turns the Boolean into text, so the formula is the quoted string 'True' or
                ' 'False'.
                certificado.DataDefinition.FormulaFields("IncluirRegistoParticipacao").Text = "'" & comRegisto & "'"

                ' The number followed by its words in brackets, e.g. 16 gives "16 (" plus
                ' DaNotaPorExtenso(16) plus ")".
                certificado.SetFormula(Of String)("ClassificacaoFinal", ClassificacaoFinal & " (" & uService.DaNotaPorExtenso(ClassificacaoFinal) & ")")
                certificado.SetFormula(Of String)("Curso", bCurso.Nome)
                ' The helper's dd-mm-yyyy text with dashes turned into slashes; the same
                ' conversion is used for issue and birth dates.
                certificado.SetFormula(Of String)("DataConclusaoCurso", Dates.To_ddmmyyyy_ZeroPadded(DataCur).Replace("-", "/"))
                certificado.SetFormula(Of String)("DataEmissao", Dates.To_ddmmyyyy_ZeroPadded(Now.Date).Replace("-", "/"))
                certificado.SetFormula(Of String)("DataNascimento", Dates.To_ddmmyyyy_ZeroPadded(ident.Nascimento).Replace("-", "/"))
                certificado.SetFormula(Of String)("Escola", .Escola.Nome.ToUpper())
                certificado.SetFormula(Of String)("EstabelecimentoEnsinoCurso", .Escola.NomeImpressao)
                certificado.SetFormula(Of String)("Fls", DTOHab.Folha)
                certificado.SetFormula(Of String)("LocalEmissao", .Escola.LocalidadeImpressao)
                certificado.SetFormula(Of String)("NomeTitular", ident.Nome)
                certificado.SetFormula(Of String)("NumeroDocumentoIdentificacao", IdenificacaoTipoDocIdent)
                certificado.SetFormula(Of String)("NumeroLivroTermo", DTOHab.Livro)
                certificado.SetFormula(Of String)("OrgaoCompetente", .Escola.TipoOrgaoGestao)
                certificado.SetFormula(Of String)("TipoDocumentoIdentificacao", Dictionaries.Try(tiposDoc, ident.Id_TipoDocIdent, ""))
                ' Same quoted-Boolean text as IncluirRegistoParticipacao: 'True' only when the
                ' chosen format is PDF.
                certificado.DataDefinition.FormulaFields("IsPDF").Text = "'" & (configDTO.PrePrintConfis.Formato = DownloadContentType.PDF) & "'"
                ' Decided from the student, the 12th-year school year as an integer and the
                ' qualification's own DL54 flag.
                certificado.SetFormula(Of Boolean)("DL54", CertificadosDiplomasReportsHelper.TemDL54(idAluno, Utils.CInteger(DTOHab.AnoLectivo12_Ano), DTOHab.CertificadoDiplomaDL54))
                If (MacauService.IsMacau()) Then certificado.SetFormula(Of String)("Portaria", MacauService.Portaria_CertificadoDiploma)

                ' Logged per printed student, after the identity fields are placed on the
                ' certificate and before the page is added.
                SaveRGPDLog(ident)

                IncreaseAllFontsSize(certificado, 0.5)
                ' Each page is named after the short report name and the student's process number,
                ' e.g. "<name>_1234".
                AddPage(certificado, configDTO.PrePrintConfis.Formato, String.Format("{0}_{1}", NomeReduzidoRelatorio, ident.NumeroProcesso))
            End Using
        End With
    End Sub

#Region "RGPD"

    Private Sub SetDadosRGPD()
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.UI.General.GetCallerIP(Me)
        ' The view text is the short name, a space, then the long name ("Certificado").
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"
    End Sub

    Private Sub SaveRGPDLog(aluno As IdentAluno)
        ' A student not yet stored (IsNew) or missing leaves no log.
        If aluno IsNot Nothing AndAlso Not aluno.IsNew Then
            ' The two identity fields the certificate prints (birth date and identity document)
            ' are recorded as accessed.
            Dim changedProps As New List(Of String)({"Data de nascimento", "Doc. Ident"}.ToList())
            Dim log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.BuildEntidadeFromAluno(aluno), changedProps, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub

#End Region

End Class
