' Builds the secondary-school diploma as a report button: it checks that a student has finished
' the course, fills a Crystal Reports template with that student's data, adds one page per student
' and publishes the result. A click goes from the parameterless Print through an options dialog to
' PrintOneFromSessionReport, while PrintAsync takes a list of student ids and runs the same
' PrintMany loop on a background task. PrintMany must run before any page is built, because it
' sets the RGPD fields and the shared logo table that the per-student methods read. Each student
' is sent to the legacy template or to one of the two 2022 templates, and every page that is added
' writes an RGPD access log.
Imports QuickReports.Calculos
Imports QuickReports.Calculos.Helper
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Gizmox.WebGUI.Forms
Imports ICSharpCode.SharpZipLib.Zip.Compression
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoNaoSuperior
Imports InovarServices.EnsinoSecundario
Imports InovarServices.GLOBAL_
Imports InovarServices.CrystalReportsExtensions
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs
Imports InovarServices
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports InovarDal
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports MembershipRolesProfiles
Imports MembershipRolesProfiles.RGPD


Public Class S02 : Inherits ButtonReport : Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Starts True, so a print started by the button's own click, which never calls Print(send),
    ''' still publishes with send set; FinishPrinting passes this flag to Publish.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Filled only by FinishPrinting with the value Publish returns, and read through the PDF
    ''' property.
    ''' </summary>
    Private _pdf As Byte()
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Logo table built once per PrintMany run with an extra POPH column. The non-artistic 2022
    ''' path reuses it for every student and overwrites its POPH cell each time.
    ''' </summary>
    Private _dtLogo As DataTable

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ' The button caption comes from the base ToString and the report code.
        ' NomeReduzidoRelatorio later passes this caption back through the same helper.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), "S02")
        ButtonToolTip = "Diploma"
        ' Wires the button click to the parameterless Print below, which validates the session
        ' student before showing options.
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
            ' Feeds the page file names in AddPageReportPorAluno and the RGPD view text built in
            ' SetDadosRGPD.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the send flag first because FinishPrinting reads _send only at the end, after the
    ''' options dialog callback has run.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Returns an empty array, so this button declares no teaching levels.
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is first set to False so the dictionary holds a key for
            ' each enum member. After that only Turma and Aluno are switched on.
            Dim r = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each v As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                r(v) = False
            Next
            r(ReportDataNeeded.Turma) = True
            r(ReportDataNeeded.Aluno) = True
            Return r
        End Get
    End Property

#End Region

    Private Sub Print()
        ' A session FK_Aluno of 0 means no student is selected. The method warns and stops before
        ' the options dialog opens.
        If (SessionHelper.GetFromSession().Report.FK_Aluno = 0) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If

        Dim f As JOpcoesS02 = New JOpcoesS02
        ' The dialog calls back with the chosen PrePrintDTO, so all printing starts from
        ' PrintOneFromSessionReport.
        f.Opcoes = AddressOf PrintOneFromSessionReport
        f.ShowDialog()
    End Sub

    Private Sub PrintOneFromSessionReport(prePrint As PrePrintDTO)
        Cursor = Cursors.WaitCursor
        Dim config As DTOReport = New DTOReport
        config.PrePrintConfis = prePrint
        ' Passes showErrors True so a failed validation for the single session student is shown to
        ' the user as a warning.
        PrintMany({SessionHelper.GetFromSession().Report.FK_Aluno}.ToList(), config, True)
        HideWarningMessage()
        ' Publishes only after PrintMany has added the page, and restores the cursor last.
        FinishPrinting(prePrint)
        Cursor = Cursors.Default
    End Sub

    Public Sub PrintAsync(idsAlunos As List(Of Integer), prePrint As PrePrintDTO)
        ShowWarningMessage()
        Dim config As DTOReport = New DTOReport
        config.PrePrintConfis = prePrint
        ' PrintMany runs on the task's worker. showErrors is False, so no warning dialog is raised
        ' from that thread, and students who fail validation are skipped silently. FinishPrinting
        ' is the completion callback, so publishing waits for all pages.
        Call New ASyncTask(300, "", Nothing).Run(Sub()
                                                     PrintMany(idsAlunos, config, False) 'é feito noutra Thread
                                                 End Sub,
                                                 Sub()
                                                     'Termina a Impressão
                                                     FinishPrinting(prePrint)
                                                 End Sub)
    End Sub

    Private Sub PrintMany(idsAlunos As List(Of Integer),
                          dto As DTOReport,
                          showErrors As Boolean)
        ' Captures the user entity, caller IP and view name once, before the loop, because
        ' SaveRGPDLog reads these fields for every student.
        SetDadosRGPD()
        ' The fund logo is loaded once and handed to each student's page. Whether it appears
        ' depends on each student's class.
        Dim fundoSocialLogo As Byte() = New ImagensService().DaLogotipoFundoSocialRelatoriosByte(1)
        ' Copies the application logo so that adding the POPH column does not change
        ' dto.MyApp.Logo. AcceptChanges marks the new schema as unchanged.
        _dtLogo = dto.MyApp.Logo.Copy()
        _dtLogo.Columns.Add("POPH", GetType(Byte()))
        _dtLogo.AcceptChanges()

        ' Each id becomes zero or one page. Ids that fail validation add nothing, and the loop
        ' goes on with the next id.
        For Each ida In idsAlunos
            AddPageReportPorAluno(ida, dto, showErrors, fundoSocialLogo)
        Next
    End Sub

    Private Function CheckCanPrintAndGetHAbilitacao(idAluno As Integer,
                                                    isArtistico As Boolean) As ValidationResult(Of DTOHabilitacoesSecundario)
        'se existe na tabela Habilitacoes
        Dim habilitacoes = DALIDENT.DB.Select.From(HabilitacoesSecundario.Schema).Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno).And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of HabilitacoesSecundario)()
        ' Looks for the student's active qualification row first; with none there is nothing to
        ' print.
        If habilitacoes Is Nothing Then
            Return ValidationResult(Of DTOHabilitacoesSecundario).NotValidResult("O(a) aluno(a) selecionado(a) não tem habilitações.", Nothing)
        End If

        'se tem classificacao final
        Dim DTOHab = New GLOBAL_.AlunoService().DaHabilitacoesSecundario(idAluno, habilitacoes.Fk_Curriculo)
        ' Rejects the student if the service finds no qualification for the row's curriculum. It
        ' also rejects a student whose average with EF is 0 or who has a blank 12th-year school
        ' year, since either one means the course is not complete.
        If DTOHab Is Nothing Then
            Return ValidationResult(Of DTOHabilitacoesSecundario).NotValidResult("O(a) aluno(a) selecionado(a) não tem habilitações.", Nothing)

        ElseIf DTOHab.Nota_MediaComEF = 0 OrElse String.IsNullOrWhiteSpace(DTOHab.AnoLectivo12_Ano) Then
            Return ValidationResult(Of DTOHabilitacoesSecundario).NotValidResult("O(a) aluno(a) selecionado(a) ainda não completou o curso.", Nothing)
        End If

        ' On success the DTO is carried in ResultObject. On failure ResultObject is Nothing, so
        ' callers must check IsValid before they read it.
        Return ValidationResult(Of DTOHabilitacoesSecundario).ValidResult(DTOHab)

    End Function

    Private Sub AddPageReportPorAluno(idAluno As Integer,
                                      configDTO As DTOReport,
                                      showErrors As Boolean,
                                      fundoSocialLogo As Byte()
                                      )
        ' The 2022 option picks a template by course type. Otherwise the legacy template is built
        ' and added here.
        If configDTO.PrePrintConfis.ModeloWordAPartir2022 Then
            Dim habilitacoes = DALIDENT.DB.Select.From(HabilitacoesSecundario.Schema).Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno).And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of HabilitacoesSecundario)()
            ' Starts from an empty DTO so bCurso can still be built when no active row exists; the
            ' chosen 2022 method then validates again and stops.
            Dim DTOHab = DTOHabilitacoesSecundario.GetEmpty()
            If (habilitacoes IsNot Nothing) Then
                DTOHab = New GLOBAL_.AlunoService().DaHabilitacoesSecundario(idAluno, habilitacoes.Fk_Curriculo)
            End If
            Dim bCurso As New Curso(DTOHab.FK_Curriculo)
            Dim isArtistico As Boolean = CodigosCursoSecundario.IsArtistico(bCurso.Codigo_Interno)
            If (isArtistico) Then
                ' Only internal code 644 asks for the variant or instrument text, and only
                ' integrated artistic courses, as decided by CursoArtisticoHelper, get a regime.
                Dim comVarianteOuInstrumento As Boolean = {644}.Contains(bCurso.Codigo_Interno)
                Dim comRegime As Boolean = CursoArtisticoHelper.isArtisticoSecundarioIntegrado(bCurso.Codigo_Interno)
                ' Codes 644, 645 and 646 print level 3; every other artistic code prints level 4.
                Dim nivel As Integer = If({644, 645, 646}.Contains(bCurso.Codigo_Interno), 3, 4)
                GetReportPorAlunoArtistico2022(idAluno, configDTO, showErrors, fundoSocialLogo, comVarianteOuInstrumento, comRegime, nivel)
            Else
                GetReportPorAluno2022(idAluno, configDTO, showErrors, fundoSocialLogo)
            End If
        Else
            Dim rpt As ReportDocument = GetReportPorAluno(idAluno, configDTO, showErrors, fundoSocialLogo)
            If rpt IsNot Nothing Then
                Dim ids As New List(Of Integer)({idAluno}.ToList())
                Dim idsIdents = New GLOBAL_.AlunoService().GetIdentificacoesSimples(ids)
                ' Uses the first identification's Processo, or 0 when none is returned, to name
                ' the page.
                Dim NumProcesso As Integer = If(idsIdents IsNot Nothing AndAlso idsIdents.Any(), idsIdents.FirstOrDefault().Processo, 0)
                ' The legacy report is disposed after AddPage, so AddPage must take what it needs
                ' from rpt during the call.
                Using rpt
                    ' With a process number of 1234 the page is named
                    ' "<NomeReduzidoRelatorio>_1234". With 0 the name is left to AddPage's
                    ' default.
                    If (NumProcesso = 0) Then
                        AddPage(rpt, configDTO.PrePrintConfis.Formato)
                    Else
                        AddPage(rpt, configDTO.PrePrintConfis.Formato, String.Format("{0}_{1}", NomeReduzidoRelatorio, NumProcesso))
                    End If
                End Using
            End If
        End If
    End Sub

    Private Function GetReportPorAluno(idAluno As Integer,
                                       configDTO As DTOReport,
                                       showErrors As Boolean,
                                       fundoSocialLogo As Byte()
                                       ) As ReportDocument

        Dim cService As New EnsinoSecundario.CurriculosService
        Dim ssService As New SecundarioService
        Dim aService As New GLOBAL_.AlunoService
        Dim uService As New InovarServices.EnsinoBasico.UtilService

        ' Validation failure returns Nothing, which AddPageReportPorAluno treats as no page for
        ' this student.
        Dim identHabilitacoes = CheckCanPrintAndGetHAbilitacao(idAluno, False)
        Dim DTOHab = identHabilitacoes.ResultObject
        If Not identHabilitacoes.IsValid Then
            If (showErrors) Then
                MyMsg.W(identHabilitacoes.Message)
            End If
            Return Nothing

        End If

        Dim ident As New IdentAluno(idAluno)
        Dim tiposDoc = uService.DaTiposIdentificacaoParaImpressao()

        Dim bCurso As Curso = New Curso(DTOHab.FK_Curriculo)

        ' The print date is today unless Data_Diploma is a real date different from the sentinel
        ' value checked here.
        Dim Data As Date = Now.Date
        If IsDate(DTOHab.Data_Diploma) AndAlso Utils.CData(DTOHab.Data_Diploma) <> New Date(1900, 1, 1) Then Data = CDate(DTOHab.Data_Diploma)

        ' These overrides change the course's DecretoLei text before it is copied into textoDL, so
        ' the DL formula shows the overridden text for these internal codes.
        If bCurso.Codigo_Interno.IsIn({340, 341, 342, 343, 344, 345, 346, 347}) Then bCurso.DecretoLei = "Portaria n.o 243-A/2012 de 13 de Agosto"
        If bCurso.Codigo_Interno = 478 Then bCurso.DecretoLei = "Portaria n.º 834/2009, de 31 de julho"
        If bCurso.Codigo_Interno = 479 Then bCurso.DecretoLei = "Portaria n.º 259/2013, de 13 de agosto"

        With configDTO.MyApp

            ' Prefers the average without EF and falls back to the one with EF when it is 0. For
            ' codes 635 and above without PAFC it uses the EF average. With PAFC it takes the
            ' larger of the two, for example 16 with EF and 17 without gives 17.
            Dim ClassificacaoFinal = DTOHab.NotaMediaSemEF
            If ClassificacaoFinal = 0 Then ClassificacaoFinal = DTOHab.Nota_MediaComEF

            If bCurso.Codigo_Interno >= 635 AndAlso Not DTOHab.PAFC Then ClassificacaoFinal = DTOHab.Nota_MediaComEF
            If DTOHab.PAFC Then ClassificacaoFinal = If(DTOHab.Nota_MediaComEF > DTOHab.NotaMediaSemEF, DTOHab.Nota_MediaComEF, DTOHab.NotaMediaSemEF)

            Dim isArtistico = CodigosCursoSecundario.IsArtistico(bCurso.Codigo_Interno)
            Dim isArtTelvilin As Boolean = False
            Dim textoDL As String = bCurso.DecretoLei
            ' For the school with this NIF, arts courses use the artisticoTelvilin section instead
            ' of the artistico one. That is why isArtistico is cleared.
            If isArtistico And .Escola.NIF = "600003108" Then
                isArtTelvilin = True
                isArtistico = False
            End If

            ' Enrolments are ordered by school year descending, so row 0 is the student's most
            ' recent class, and only that class is checked for POPH funding.
            Dim DTTurmas As DataTable = DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(ident.Pk_IdentAluno).OrderDesc(Turma.Columns.AnoLectivo).ExecuteDataSet().Tables(0)
            Dim financiadoPOPH As Boolean = False
            If DTTurmas.Rows.Count > 0 Then
                Dim idTurma As Integer = DataRows.Try(DTTurmas.Rows(0), Turma.Columns.Pk_Turma, 0)
                financiadoPOPH = New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(idTurma)
            End If

            ' Falls back to Nothing when the document type id has no printable name, and
            ' String.Concat then treats it as empty.
            Dim IdenificacaoTipoDocIdent As String = Dictionaries.Try(tiposDoc, ident.Id_TipoDocIdent, Nothing)

            ' With both CC options the text becomes "<type> nº <number>, com a data de validade de
            ' <dd-mm-yyyy>". Type id 5 instead goes through TryGetBIFromCC, and any other type
            ' gets just the type and the number.
            If (configDTO.PrePrintConfis.ComDigitosCC AndAlso configDTO.PrePrintConfis.ComDataValidadeDocIdent) Then
                IdenificacaoTipoDocIdent = String.Concat(IdenificacaoTipoDocIdent, " nº ", ident.OutroDocIdent, ", com a data de validade de ", Dates.To_ddmmyyyy_ZeroPadded(ident.ValidadeDocIdent))
            ElseIf ident.Id_TipoDocIdent = 5 Then
                IdenificacaoTipoDocIdent = String.Concat(IdenificacaoTipoDocIdent, " nº ", ident.OutroDocIdent.TryGetBIFromCC)
            Else
                IdenificacaoTipoDocIdent = String.Concat(IdenificacaoTipoDocIdent, " nº ", ident.OutroDocIdent)
            End If

            Dim SEC002 As New SEC002_Diploma

            SEC002.SetFormula(Of String)("Aluno", ident.Nome)
            SEC002.SetFormula(Of String)("Ano", Data.Year.ToString)
            SEC002.SetFormula(Of String)("Ano_Conclusao", DTOHab.AnoLectivo12Ano_Texto)
            SEC002.SetFormula(Of String)("Cargo_Titular_Orgao_Admn", .Escola.TipoOrgaoGestao)
            SEC002.SetFormula(Of String)("CargoDireccao", .Escola.TipoOrgaoGestao)
            SEC002.SetFormula(Of String)("CargoServicosAdministrativos", .Escola.TipoChefeServicosAdministrativos)
            SEC002.SetFormula(Of String)("Classif_Final", ClassificacaoFinal & " (" & uService.DaNotaPorExtenso(ClassificacaoFinal) & ")")
            SEC002.SetFormula(Of String)("Dia", Data.Day.ToString)
            SEC002.SetFormula(Of String)("DL", textoDL)
            SEC002.SetFormula(Of String)("Doc_Aluno", IdenificacaoTipoDocIdent)
            SEC002.SetFormula(Of String)("Escola", .Escola.Nome.ToUpper())
            SEC002.SetFormula(Of String)("folha", DTOHab.Folha)
            SEC002.SetFormula(Of String)("livro", DTOHab.Livro)
            SEC002.SetFormula(Of String)("Localidade", .Escola.LocalidadeImpressao)
            SEC002.SetFormula(Of String)("Mes", New InovarServices.GLOBAL_.UtilService().DaNomeMes(Data.Month, False))
            SEC002.SetFormula(Of String)("Titular_Orgao_Admn", .Escola.NomeOrgaoGestao)
            SEC002.SetFormula(Of String)("areaFormacao", DTOHab.Projecto)

            If (isArtTelvilin) Then
                ' When isArtTelvilin is set, "Curso de" is removed. Otherwise "Curso" is removed,
                ' so a name "Curso X" becomes " X" with its leading space kept.
                SEC002.SetFormula(Of String)("Curso", bCurso.Nome.Replace("Curso de", ""))
            Else
                SEC002.SetFormula(Of String)("Curso", bCurso.Nome.Replace("Curso", ""))
            End If

            SEC002.SetFormula(Of Boolean)("artisticoTelvilin", isArtTelvilin)
            SEC002.SetFormula(Of Boolean)("artistico", isArtistico)
            ' The tecnologico list is a subset of the codes cientifico excludes, so the two flags
            ' are never both true. Codes 340–347 and 639–646 set neither.
            SEC002.SetFormula(Of Boolean)("cientifico", Not bCurso.Codigo_Interno.IsIn({203, 204, 205, 206, 207, 208, 209, 210, 211, 212, 213, 340, 341, 342, 343, 344, 345, 346, 347, 639, 640, 641, 642, 643, 644, 645, 646, 488, 489, 490, 491, 492, 493, 494, 495, 496, 497, 498, 499, 500, 501, 502, 503, 504, 505, 506, 507, 508, 509, 510, 478, 479, 623, 624, 629, 659}))
            SEC002.SetFormula(Of Boolean)("tecnologico", bCurso.Codigo_Interno.IsIn({203, 204, 205, 206, 207, 208, 209, 210, 211, 212, 213, 488, 489, 490, 491, 492, 493, 494, 495, 496, 497, 498, 499, 500, 501, 502, 503, 504, 505, 506, 507, 508, 509, 510, 478, 479, 623, 624, 629, 659}))

            ' This path builds its own logo copy for each report instead of using _dtLogo. The
            ' POPH cell is filled only when the latest class is funded.
            Dim dt As DataTable = .Logo.Copy()
            dt.Columns.Add("POPH", GetType(Byte()))
            dt.AcceptChanges()
            If (financiadoPOPH) Then dt.Rows(0)("POPH") = fundoSocialLogo
            SEC002.Database.Tables(0).SetDataSource(dt)


            ' Logged once the report is fully populated, just before it is returned to be added as
            ' a page.
            SaveRGPDLog(ident)

            GetReportPorAluno = SEC002
        End With
    End Function

    Private Sub GetReportPorAluno2022(idAluno As Integer, configDTO As DTOReport, showErrors As Boolean, fundoSocialLogo As Byte())
        Dim cService As New EnsinoSecundario.CurriculosService
        Dim ssService As New SecundarioService
        Dim aService As New GLOBAL_.AlunoService
        Dim uService As New InovarServices.EnsinoBasico.UtilService

        Dim identHabilitacoes = CheckCanPrintAndGetHAbilitacao(idAluno, False)
        Dim DTOHab = identHabilitacoes.ResultObject
        If Not identHabilitacoes.IsValid Then
            If (showErrors) Then
                MyMsg.W(identHabilitacoes.Message)
            End If
            Return
        End If

        Dim ident As New IdentAluno(idAluno)
        Dim tiposDoc = uService.DaTiposIdentificacaoParaImpressao()

        Dim bCurso As Curso = New Curso(DTOHab.FK_Curriculo)
        Dim DataCur As Date
        ' DataCur stays at Date's default value when Data_Diploma is missing or equals the
        ' sentinel, and that value is then formatted as the completion date.
        If IsDate(DTOHab.Data_Diploma) AndAlso Utils.CData(DTOHab.Data_Diploma) <> New Date(1900, 1, 1) Then DataCur = CDate(DTOHab.Data_Diploma)

        With configDTO.MyApp

            Dim ClassificacaoFinal = DTOHab.NotaMediaSemEF
            If ClassificacaoFinal = 0 Then ClassificacaoFinal = DTOHab.Nota_MediaComEF
            ' Same average selection as the legacy path. The ElseIf gives the same result because
            ' the two conditions cannot both hold.
            If bCurso.Codigo_Interno >= 635 AndAlso Not DTOHab.PAFC Then
                ClassificacaoFinal = DTOHab.Nota_MediaComEF
            ElseIf DTOHab.PAFC Then
                ClassificacaoFinal = If(DTOHab.Nota_MediaComEF > DTOHab.NotaMediaSemEF, DTOHab.Nota_MediaComEF, DTOHab.NotaMediaSemEF)
            End If

            Dim DTTurmas As DataTable = DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(ident.Pk_IdentAluno).OrderDesc(Turma.Columns.AnoLectivo).ExecuteDataSet().Tables(0)
            Dim financiadoPOPH As Boolean = False
            If DTTurmas.Rows.Count > 0 Then
                Dim idTurma As Integer = DataRows.Try(DTTurmas.Rows(0), Turma.Columns.Pk_Turma, 0)
                financiadoPOPH = New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(idTurma)
            End If

            Dim IdenificacaoTipoDocIdent As String = ""
            ' Prints only the raw number here; the type name goes to its own formula.
            ' TryGetBIFromCC is applied only for type 5 when ComDigitosCC is off.
            If (configDTO.PrePrintConfis.ComDigitosCC OrElse ident.Id_TipoDocIdent <> 5) Then
                IdenificacaoTipoDocIdent = ident.OutroDocIdent
            Else
                IdenificacaoTipoDocIdent = ident.OutroDocIdent.TryGetBIFromCC
            End If

            ' The report is disposed when the Using block ends, after AddPage, just as in the
            ' legacy path.
            Using diploma As New SEC002_Diploma_2022


                diploma.SetFormula(Of Double)("ClassificacaoFinal", ClassificacaoFinal)
                diploma.SetFormula(Of String)("Curso", bCurso.Nome.Replace("Curso ", ""))
                ' Dates are formatted as dd-mm-yyyy and the dashes are replaced, giving
                ' dd/mm/yyyy.
                diploma.SetFormula(Of String)("DataConclusaoCurso", Dates.To_ddmmyyyy_ZeroPadded(DataCur).Replace("-", "/"))
                diploma.SetFormula(Of String)("DataEmissao", Dates.To_ddmmyyyy_ZeroPadded(Now.Date).Replace("-", "/"))
                diploma.SetFormula(Of String)("DataNascimento", Dates.To_ddmmyyyy_ZeroPadded(ident.Nascimento).Replace("-", "/"))
                diploma.SetFormula(Of String)("Escola", .Escola.Nome.ToUpper())
                diploma.SetFormula(Of String)("EstabelecimentoEnsinoCurso", .Escola.NomeImpressao)
                diploma.SetFormula(Of String)("Fls", DTOHab.Folha)
                diploma.SetFormula(Of String)("LocalEmissao", .Escola.LocalidadeImpressao)
                diploma.SetFormula(Of String)("NomeTitular", ident.Nome)
                diploma.SetFormula(Of String)("NumeroDocumentoIdentificacao", IdenificacaoTipoDocIdent)
                diploma.SetFormula(Of String)("NumeroLivroTermo", DTOHab.Livro)
                diploma.SetFormula(Of String)("OrgaoCompetente", .Escola.TipoOrgaoGestao)
                diploma.SetFormula(Of String)("TipoDocumentoIdentificacao", Dictionaries.Try(tiposDoc, ident.Id_TipoDocIdent, ""))
                diploma.SetFormula(Of String)("CodigoDocumento", DTOHab.CodigoDocumentoDiploma)
                diploma.SetFormula(Of String)("NumeroDiploma", DTOHab.NumeroDocumentoDiploma)
                diploma.SetFormula(Of String)("PasseJovem", DTOHab.PasseJovemDiploma)
                ' The formula text is a quoted string literal, "'True'" or "'False'", so the
                ' template compares it as text rather than as a Boolean.
                diploma.DataDefinition.FormulaFields("IsPDF").Text = "'" & (configDTO.PrePrintConfis.Formato = DownloadContentType.PDF) & "'"
                ' AnoLectivo12_Ano is converted to an integer with Utils.CInteger before it is
                ' passed to the DL54 helper.
                diploma.SetFormula(Of Boolean)("DL54", CertificadosDiplomasReportsHelper.TemDL54(idAluno, Utils.CInteger(DTOHab.AnoLectivo12_Ano), DTOHab.CertificadoDiplomaDL54))

                ' The Portaria formula is set only when MacauService reports a Macau deployment;
                ' otherwise the template keeps its own value.
                If (MacauService.IsMacau()) Then diploma.SetFormula(Of String)("Portaria", MacauService.Portaria_CertificadoDiploma)

                ' _dtLogo is shared across students, so the POPH cell is always written. Nothing
                ' for a class without funding keeps the previous student's logo from carrying
                ' over.
                _dtLogo.Rows(0)("POPH") = If(financiadoPOPH, fundoSocialLogo, Nothing)
                ' The resized logo table feeds table 0 and the QR code built from LinkDiploma
                ' feeds table 1, so the data source order must match the template's table order.
                Dim dtLogoRedimensionado = RedimensionaLogosCrystal(diploma, _dtLogo, 1.45, 4.6, 0, 0)
                diploma.Database.Tables(0).SetDataSource(dtLogoRedimensionado)
                Dim dtQRCode = InovarServices.EnsinoBasico.ImpressoesService.GetDTQRCode(DTOHab.LinkDiploma)
                diploma.Database.Tables(1).SetDataSource(dtQRCode)
                SaveRGPDLog(ident)

                ' Font growth is applied after all formulas and data are set, just before the page
                ' is added under "<NomeReduzidoRelatorio>_<NumeroProcesso>".
                IncreaseAllFontsSize(diploma, 0.5)
                AddPage(diploma, configDTO.PrePrintConfis.Formato, String.Format("{0}_{1}", NomeReduzidoRelatorio, ident.NumeroProcesso))

            End Using
        End With
    End Sub

    Private Sub GetReportPorAlunoArtistico2022(idAluno As Integer,
                                               configDTO As DTOReport,
                                               showErrors As Boolean,
                                               fundoSocialLogo As Byte(),
                                               comVarianteOuInstrumento As Boolean,
                                               comRegime As Boolean,
                                               nivel As Integer)

        Dim cService As New EnsinoSecundario.CurriculosService
        Dim ssService As New SecundarioService
        Dim aService As New GLOBAL_.AlunoService
        Dim uService As New InovarServices.EnsinoBasico.UtilService

        ' Shares the validation used by the other templates; a failure adds no page.
        Dim identHabilitacoes = CheckCanPrintAndGetHAbilitacao(idAluno, True)
        Dim DTOHab = identHabilitacoes.ResultObject
        If Not identHabilitacoes.IsValid Then
            If (showErrors) Then
                MyMsg.W(identHabilitacoes.Message)
            End If
            Return
        End If

        Dim ident As New IdentAluno(idAluno)
        Dim tiposDoc = uService.DaTiposIdentificacaoParaImpressao()

        Dim bCurso As Curso = New Curso(DTOHab.FK_Curriculo)
        Dim DataCur As Date
        If IsDate(DTOHab.Data_Diploma) AndAlso Utils.CData(DTOHab.Data_Diploma) <> New Date(1900, 1, 1) Then DataCur = CDate(DTOHab.Data_Diploma)

        With configDTO.MyApp

            Dim ClassificacaoFinal = DTOHab.NotaMediaSemEF
            If ClassificacaoFinal = 0 Then ClassificacaoFinal = DTOHab.Nota_MediaComEF
            If bCurso.Codigo_Interno >= 635 AndAlso Not DTOHab.PAFC Then
                ClassificacaoFinal = DTOHab.Nota_MediaComEF
            ElseIf DTOHab.PAFC Then
                ClassificacaoFinal = If(DTOHab.Nota_MediaComEF > DTOHab.NotaMediaSemEF, DTOHab.Nota_MediaComEF, DTOHab.NotaMediaSemEF)
            End If

            Dim DTTurmas As DataTable = DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(ident.Pk_IdentAluno).OrderDesc(Turma.Columns.AnoLectivo).ExecuteDataSet().Tables(0)
            Dim financiadoPOPH As Boolean = False
            If DTTurmas.Rows.Count > 0 Then
                Dim idTurma As Integer = DataRows.Try(DTTurmas.Rows(0), Turma.Columns.Pk_Turma, 0)
                financiadoPOPH = New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(idTurma)
            End If

            Dim IdenificacaoTipoDocIdent As String = ""
            If (configDTO.PrePrintConfis.ComDigitosCC OrElse ident.Id_TipoDocIdent <> 5) Then
                IdenificacaoTipoDocIdent = ident.OutroDocIdent
            Else
                IdenificacaoTipoDocIdent = ident.OutroDocIdent.TryGetBIFromCC
            End If

            ' Enrolment data is looked up for the session's current school year, not for the year
            ' the course was completed.
            Dim matriculaInfo = New MatriculaService().DaDadosMatriculaPeloAnoLectivo(ident.Pk_IdentAluno, configDTO.MySession.AnoLectivo.Inteiro)

            Dim varianteInstrumento As String = ""
            If (comVarianteOuInstrumento) Then varianteInstrumento = "(variante ou instrumento, quando aplicável)"

            Dim regime As String = ""
            ' Articulado is checked before integrado, and integrado before supletivo. If none is
            ' set, the placeholder "(regime)" is printed.
            If (comRegime) Then
                If (matriculaInfo.AlunoComEnsinoArticulado) Then
                    regime = "articulado"
                ElseIf (matriculaInfo.EnsinoArtisticoIntegrado) Then
                    regime = "integrado"
                ElseIf (matriculaInfo.EnsinoArtisticoSupletivo) Then
                    regime = "supletivo"
                Else
                    regime = "(regime)"
                End If
            End If

            ' The placeholder text stays unless the factory finds an education and training area
            ' for the course's internal code.
            Dim codigoAreaEducacaoFormacao As String = "(identificação do código e área de educação e formação)"
            Dim AEF = DataAcessFactorys.CursoAreaEducacaoFormacaoArtisticoFactory.GetByCodigoInterno(bCurso.Codigo_Interno)
            If (AEF IsNot Nothing) Then codigoAreaEducacaoFormacao = AEF.NomeAEF


            Using diploma As New SEC002_Diploma_ArtisticoEspecializado_2022
                ' Unlike the non-artistic 2022 path, this one copies the logo for each student
                ' instead of reusing _dtLogo.
                Dim logoCopia = .Logo.Copy()
                logoCopia.Columns.Add("POPH", GetType(Byte()))
                logoCopia.AcceptChanges()
                If (financiadoPOPH) Then logoCopia.Rows(0)("POPH") = fundoSocialLogo
                Dim dtLogoRedimensionado = RedimensionaLogosCrystal(diploma, logoCopia, 1.45, 4.6, 0, 0)
                diploma.Database.Tables(0).SetDataSource(dtLogoRedimensionado)
                Dim dtQRCode = InovarServices.EnsinoBasico.ImpressoesService.GetDTQRCode(DTOHab.LinkDiploma)
                diploma.Database.Tables(1).SetDataSource(dtQRCode)

                diploma.SetFormula(Of String)("ClassificacaoFinal", ClassificacaoFinal & " (" & uService.DaNotaPorExtenso(ClassificacaoFinal) & ")")
                diploma.SetFormula(Of String)("CodigoAreaEducacaoFormacao", codigoAreaEducacaoFormacao)
                ' "Curso Secundário de " is removed before "Curso de ", so the longer prefix is
                ' stripped first.
                diploma.SetFormula(Of String)("Curso", bCurso.Nome.Replace("Curso Secundário de ", "").Replace("Curso de ", ""))
                diploma.SetFormula(Of String)("VarianteOuInstrumento", varianteInstrumento)
                diploma.SetFormula(Of String)("Regime", regime)
                diploma.SetFormula(Of String)("DataConclusaoCurso", Dates.To_ddmmyyyy_ZeroPadded(DataCur).Replace("-", "/"))
                diploma.SetFormula(Of String)("DataEmissao", Dates.To_ddmmyyyy_ZeroPadded(Now.Date).Replace("-", "/"))
                diploma.SetFormula(Of String)("DataNascimento", Dates.To_ddmmyyyy_ZeroPadded(ident.Nascimento).Replace("-", "/"))
                diploma.SetFormula(Of String)("Escola", .Escola.Nome.ToUpper())
                diploma.SetFormula(Of String)("EstabelecimentoEnsinoCurso", .Escola.NomeImpressao)
                diploma.SetFormula(Of String)("Fls", DTOHab.Folha)
                diploma.SetFormula(Of String)("LocalEmissao", .Escola.LocalidadeImpressao)
                diploma.SetFormula(Of String)("NomeTitular", ident.Nome)
                diploma.SetFormula(Of String)("NumeroDocumentoIdentificacao", IdenificacaoTipoDocIdent)
                diploma.SetFormula(Of String)("NumeroLivroTermo", DTOHab.Livro)
                diploma.SetFormula(Of String)("OrgaoCompetente", .Escola.TipoOrgaoGestao)
                diploma.SetFormula(Of String)("TipoDocumentoIdentificacao", Dictionaries.Try(tiposDoc, ident.Id_TipoDocIdent, ""))
                diploma.SetFormula(Of String)("CodigoDocumento", DTOHab.CodigoDocumentoDiploma)
                diploma.SetFormula(Of String)("NumeroDiploma", DTOHab.NumeroDocumentoDiploma)
                diploma.SetFormula(Of String)("PasseJovem", DTOHab.PasseJovemDiploma)
                diploma.SetFormula(Of String)("Nivel", nivel.ToString())
                ' Every regime value set above is non-blank, so ComRegime is "'True'" exactly when
                ' comRegime was True, and the same holds for ComVarianteOuInstrumento and code
                ' 644.
                diploma.DataDefinition.FormulaFields("ComRegime").Text = "'" & (Not String.IsNullOrWhiteSpace(regime)) & "'"
                diploma.DataDefinition.FormulaFields("ComVarianteOuInstrumento").Text = "'" & (Not String.IsNullOrWhiteSpace(varianteInstrumento)) & "'"
                diploma.DataDefinition.FormulaFields("IsPDF").Text = "'" & (configDTO.PrePrintConfis.Formato = DownloadContentType.PDF) & "'"
                ' Passes ident.Pk_IdentAluno where the other 2022 template passes idAluno.
                diploma.SetFormula(Of Boolean)("DL54", CertificadosDiplomasReportsHelper.TemDL54(ident.Pk_IdentAluno, Utils.CInteger(DTOHab.AnoLectivo12_Ano), DTOHab.CertificadoDiplomaDL54))


                SaveRGPDLog(ident)

                IncreaseAllFontsSize(diploma, 0.5)
                AddPage(diploma, configDTO.PrePrintConfis.Formato, String.Format("{0}_{1}", NomeReduzidoRelatorio, ident.NumeroProcesso))

            End Using
        End With
    End Sub

    Private Sub FinishPrinting(prePrint As PrePrintDTO)
        ' Publishes every page added so far using the stored _send flag, and keeps the returned
        ' bytes for the PDF property.
        _pdf = Publish(_send, prePrint, True)
    End Sub

#Region "RGPD"

    Private Sub SetDadosRGPD()
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.UI.General.GetCallerIP(Me)
        ' The view name is the short report name, a space, then the long name.
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"
    End Sub

    Private Sub SaveRGPDLog(aluno As IdentAluno)
        ' Students not yet saved (IsNew) or Nothing are not logged. Each log names "Doc. Ident" as
        ' the touched property, together with the IP, view and user captured in SetDadosRGPD.
        If aluno IsNot Nothing AndAlso Not aluno.IsNew Then
            Dim changedProps As New List(Of String)({"Doc. Ident"}.ToList())

            Dim log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.BuildEntidadeFromAluno(aluno), changedProps, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub

#End Region

End Class
