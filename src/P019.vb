' Builds vocational-course certificates for one or more students as Crystal Reports pages and
' publishes them together as one document. The public Print entry checks the session's class and
' student selection, then opens an options dialog whose confirmation calls GeraMapa; that runs
' PrintALL in an asynchronous task and passes Finish as the follow-up callback. PrintALL resolves
' the set of enrolments and sends each one to the full 2022 certificate, the partial 2022
' certificate or the older model. Each builder logs data access, fills one report and adds its
' page. Students without a qualifying record are collected in a shared MyDTO, reported by Finish,
' which then stores the published bytes for the PDF property. Option Compare Text makes = and <>
' on strings in this file case-insensitive.
Option Compare Text

Imports CrystalDecisions.CrystalReports.Engine
Imports Gizmox.WebGUI.Common
Imports InovarMais.Core

Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.UI
Imports InovarMais.Reporting
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL.DALIDENT
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.EnsinoBasico
Imports InovarServices.Profissional
Imports InovarServices.Utils
Imports MembershipRolesProfiles.RGPD

''' <summary>
''' Report button for the certificate; besides the click, IAmReportButton exposes its names, needed
''' data, teaching levels and the produced bytes to other callers.
''' </summary>
Public Class P019
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis
    ''' <summary>
    ''' Passed to Publish in Finish. It is set only by the public Print(send) and kept for later
    ''' runs, so a click after Print(False) still uses False.
    ''' </summary>
    Private _send As Boolean = True


    ''' <summary>
    ''' Per-run state shared between the background work and Finish: the report context and the
    ''' students skipped for lacking a final average.
    ''' </summary>
    Private Class MyDTO
        ''' <summary>
        ''' Each entry is a "NumeroProcesso - Nome" string, one per skipped enrolment; Finish joins
        ''' them with new lines for its warning.
        ''' </summary>
        Public Property AlunosSemMedia As New List(Of String)
        Public Property dtoReport As DTOReport
        Public Sub New()
            dtoReport = New DTOReport
        End Sub
        Public Sub New(dto As DTOReport)
            Me.dtoReport = dto
        End Sub
    End Class


    ''' <summary>
    ''' NomeOriginalBotao must be set before the ButtonText lookup, because that call receives it
    ''' twice as arguments.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P019"
        ButtonToolTip = "Certificado"
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ' Routes the button click to the private Print overload.
        SetActionToPrintClick(AddressOf Print)
    End Sub
    ''' <summary>
    ''' Entry for callers that choose whether Publish sends the result. The flag is stored first
    ''' because Finish reads it only at the end of the asynchronous run.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub


#Region "Code for Mobile"
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Starts every ReportDataNeeded member at False so the dictionary has an entry for each, then
    ''' asks only for the student; Turma is set to False again explicitly.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim retorno As Dictionary(Of ReportDataNeeded, Boolean) = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In System.Enum.GetValues((GetType(ReportDataNeeded)))
                retorno(value) = False
            Next
            retorno(ReportDataNeeded.Aluno) = True
            retorno(ReportDataNeeded.Turma) = False
            Return retorno
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Only the secondary-level vocational course level is offered.
            Return {(NivelEnsino.CursoProfissionalSecundario)}
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Checks run in a fixed order: users flagged E_INOVAR leave silently, a class is required
    ''' next, then either enrolments or a single student; only after that does the options dialog
    ''' open.
    ''' </summary>
    Private Sub Print()
        'Galmelio não pode imprimir certificados.
        If SessionHelper.GetFromSession.User.E_INOVAR = True Then
            Exit Sub
        End If

        Dim sessao = SessionHelper.GetFromSession

        If sessao.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' Both conditions must hold to stop. An empty Matriculas is accepted when FK_Aluno is set,
        ' because PrintALL then adds the session's current enrolment.
        If sessao.Report.Matriculas.Count = 0 AndAlso sessao.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        Dim isAdmin = sessao.User.E_Administrador
        ' The dialog calls GeraMapa through PodeImprimir with the chosen options; nothing is
        ' printed unless that callback fires.
        Dim chooser = New JEscolherDadosP019 With {
            .PodeImprimir = AddressOf GeraMapa
        }

        ' The administrator flag fills two of the options, and the session's class id is passed as
        ' well.
        chooser.PopulateForm(0, isAdmin, isAdmin, True, True, True, False, sessao.Report.FK_Turma, True)
        chooser.ShowDialog()
    End Sub

    ''' <summary>
    ''' Receives the dialog's choices and runs the per-student work as a task. Finish is the second
    ''' callback, so it sees the AlunosSemMedia entries and pages that PrintALL produced.
    ''' </summary>
    Private Sub GeraMapa(data As PrePrintDTO, MediaCursoDL139 As Boolean, ComModulosMasSemAsNotas As Boolean, NovoModeloImpresso As Boolean, NovoModeloPAFC As Boolean)
        Dim myDto = New MyDTO()
        myDto.dtoReport.PrePrintConfis = data

        ' The first argument evaluates to 300, since / is floating-point division in Visual Basic.
        Dim task As New ASyncTask(1000 * 30 / 100, "", Nothing)
        task.Run(Sub()
                     PrintALL(myDto, data.ModeloWordAPartir2022, MediaCursoDL139, ComModulosMasSemAsNotas, NovoModeloImpresso, NovoModeloPAFC, data.CargaModulos)
                 End Sub, Sub()
                              Finish(myDto)
                          End Sub)
    End Sub


    ''' <summary>
    ''' Walks the enrolment-to-student pairs and picks a certificate builder for each. The builders'
    ''' boolean results are not read here; skipped students are known only through AlunosSemMedia.
    ''' </summary>
    Private Sub PrintALL(myDto As MyDTO, ModeloWordAPartir2022 As Boolean, MediaCursoDL139 As Boolean, ComModulosMasSemAsNotas As Boolean, NovoModeloImpresso As Boolean, NovoModeloPAFC As Boolean, OpcoesCargaModulos As Boolean)


        '-------QUAIS OS ALUNOS
        Dim sessao = myDto.dtoReport.MySession
        ' Keys are enrolment ids and values are student ids, matching the IDMatricula and IDAluno
        ' arguments passed below.
        Dim dic As Dictionary(Of Int32, Int32) = sessao.Report.Matriculas
        ' Normalises the selection. A single placeholder entry with key 0 is replaced by the
        ' session's current enrolment and student, and a single real entry is kept. With zero or
        ' several entries the current enrolment is added, or overwritten if already present.
        ' Example: {0→5} becomes {FK_Matricula→FK_Aluno}, while {11→5, 12→6} with current 12→6
        ' stays at two entries.
        If dic.Count = 1 Then
            If dic.ContainsKey(0) Then
                dic.Clear()
                dic(sessao.Report.FK_Matricula) = sessao.Report.FK_Aluno
            End If
        Else
            dic(sessao.Report.FK_Matricula) = sessao.Report.FK_Aluno
        End If


        ' Course id, name and ordinance text are looked up once from the class and shared by every
        ' student in the loop.
        Dim CursoService As New InovarProfissionalDAL.DAL.CursoService()
        Dim IDTurma = myDto.dtoReport.MySession.Report.FK_Turma
        Dim IDCurso As Integer = CursoService.DaIDCursoPelaTurma(IDTurma)
        Dim NomeCurso As String = CursoService.DaNomeCursoPelaTurma(IDTurma)
        Dim PortariaCurso As String = CursoService.DaPortariaCursoPelaTurma(IDTurma, 0)
        For Each __item As KeyValuePair(Of Int32, Int32) In dic

            ' The 2022 models print the full certificate only when the chosen kind of average is
            ' stored and nonzero; a missing or zero average falls back to the partial certificate.
            If (ModeloWordAPartir2022) Then '2022

                Dim hab = New Habilitacao(Habilitacao.Columns.Fk_Matricula, __item.Key)

                ' Example: with MediaCursoDL139 True, a record whose DL139 average is 14 goes to
                ' Imprime2022 even if MediaCurso is empty, while a DL139 average of 0 goes to
                ' ImprimeParcial2022.
                If MediaCursoDL139 AndAlso hab.MediaCurso_DecLei139HasValue AndAlso hab.MediaCurso_DecLei139 <> 0 Then
                    Imprime2022(myDto, MediaCursoDL139, ComModulosMasSemAsNotas, NovoModeloImpresso, NovoModeloPAFC, IDCurso, NomeCurso, PortariaCurso,
                             __item.Key, __item.Value, IDTurma)
                ElseIf Not MediaCursoDL139 AndAlso hab.MediaCursoHasValue AndAlso hab.MediaCurso <> 0 Then
                    Imprime2022(myDto, MediaCursoDL139, ComModulosMasSemAsNotas, NovoModeloImpresso, NovoModeloPAFC, IDCurso, NomeCurso, PortariaCurso,
                             __item.Key, __item.Value, IDTurma)
                Else
                    ImprimeParcial2022(myDto, MediaCursoDL139, ComModulosMasSemAsNotas, NovoModeloImpresso, NovoModeloPAFC, IDCurso, NomeCurso, PortariaCurso,
                             __item.Key, __item.Value, IDTurma)
                End If
            Else 'velhitude (decreto lei - 2018)
                ' In the older model, Imprime does its own average check and skips students
                ' without an average instead of printing a partial certificate.
                Imprime(myDto, MediaCursoDL139, ComModulosMasSemAsNotas, NovoModeloImpresso, NovoModeloPAFC, OpcoesCargaModulos, IDCurso, NomeCurso, PortariaCurso,
                             __item.Key, __item.Value, IDTurma)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Builds the partial 2022 certificate. Unlike the full one, it only requires that an
    ''' habilitação record exists for the enrolment; the average is not checked. Returns False after
    ''' recording the student in AlunosSemMedia, and True once a page has been added.
    ''' </summary>
    Private Function ImprimeParcial2022(myDto As MyDTO, MediaCursoDL139 As Boolean, ComModulosMasSemAsNotas As Boolean, NovoModeloImpresso As Boolean, NovoModeloPAFC As Boolean, IDCurso As Integer, NomeCurso As String, PortariaCurso As String,
                             IDMatricula As Integer, IdAluno As Integer, IDTurma As Integer) As Boolean

        Dim session = myDto.dtoReport.MySession
        Dim app = myDto.dtoReport.MyApp
        Dim PrePrintCFG = myDto.dtoReport.PrePrintConfis

        'objectos necessarios
        Dim UtilService As New InovarProfissionalDAL.DAL.UtilService
        Dim ImpressoesService As New InovarProfissionalDAL.DAL.ImpressoesService
        Dim MatriculaService As New InovarProfissionalDAL.DAL.MatriculaService
        Dim CursoService As New InovarProfissionalDAL.DAL.CursoService
        Dim TurmaService As New InovarProfissionalDAL.DAL.TurmaService
        Dim HabService As New InovarProfissionalDAL.DAL.HabilitacaoService

        'variaveis que vamos necessitar
        Dim Nome As String = ""
        Dim OutroDocIdent As String = ""
        Dim TipoDocIdent As String = ""
        Dim validadeDocIdent As String = ""
        Dim PAP As Double = 0
        Dim FCT As Double = 0
        Dim TermoLivro As String = ""
        Dim TermoFolha As String = ""
        Dim AnoConclusao As String = ""

        Dim NomeCertif As String = GetNomeCertificacao(NomeCurso)

        ' Loaded by enrolment id. IsNew True means no stored row exists, which is the only skip
        ' condition in this method.
        Dim hab = New Habilitacao(Habilitacao.Columns.Fk_Matricula, IDMatricula) 'tABELA DAS HABILITACOES

        Dim OkHab As Boolean = True 'devolve valor consoante a media de curso

        'Estudante sem media
        If hab.IsNew = False Then
            If hab.PapHasValue Then
                PAP = hab.Pap
            End If

            If hab.FctHasValue Then
                FCT = hab.Fct
            End If

            ' Compared by reference with DBNull.Value, so the text conversion runs only for stored
            ' values.
            If hab.TermoLivro IsNot DBNull.Value Then
                TermoLivro = CStr(hab.TermoLivro)
            End If

            If hab.TermoFolha IsNot DBNull.Value Then
                TermoFolha = CStr(hab.TermoFolha)
            End If

            If hab.AnoLectivoConclusao <> "" Then
                ' & binds looser than +, so a stored year Y yields "Y/Y+1". The stored text must
                ' be numeric, or CInt throws.
                AnoConclusao = CStr(hab.AnoLectivoConclusao) & "/" & CInt(hab.AnoLectivoConclusao) + 1
            End If
        Else
            OkHab = False
        End If


        Dim identAluno = New IdentAluno(IdAluno)

        Dim TabImprimir As DataTable = Nothing

        'Imprime Mapa
        If OkHab = False Then

            ' The student's identity is still loaded here so the warning can name them.
            myDto.AlunosSemMedia.Add($"{identAluno.NumeroProcesso} - {identAluno.Nome}")
            Return False

        Else
            ' An access log entry is written for each student whose certificate is actually built,
            ' before their personal data is read for the page.
            SaveRGPD({IdAluno}.ToList)

            ' Same call as in Imprime2022 except for the final argument, which is True here.
            TabImprimir = (New InovarServices.Profissional.P019()).ImprimirMapa0192022(IDTurma, IdAluno, app.Escola.ID, PAP, FCT, True, True, app.Config_profissional.AnoCurricular123, False, app.Escola_Profissional.CodigoMISI, NovoModeloPAFC, True)

            Nome = identAluno.Nome

            If identAluno.Id_TipoDocIdentHasValue Then
                TipoDocIdent = UtilService.DaTipoIdentificacao(identAluno.Id_TipoDocIdent, False)
            End If
            If identAluno.OutroDocIdent IsNot DBNull.Value Then
                OutroDocIdent = CStr(identAluno.OutroDocIdent)
            End If

            If identAluno.Data_BiHasValue Then
                Dim DataBilhete = identAluno.Data_Bi
                DataBilhete.ToShortDateString()
            End If
            If identAluno.ValidadeDocIdentHasValue Then
                validadeDocIdent = ", com a data de validade de " & identAluno.ValidadeDocIdent.ToShortDateString()
            End If

            Dim arquivo = If(identAluno.Id_ArquivoHasValue, (New ArquivoIdentificacao(identAluno.Id_Arquivo)).Descr, Nothing)

            ' Falls back to the class's course start and end years when the record has no
            ' conclusion year.
            If AnoConclusao = "" Then
                AnoConclusao = TurmaService.DaAnoInicioFimCurso(IDTurma)
            End If

            '------------- CARGA Horaria FCT-------------------------------
            'Vamos buscar as disciplinas para fazer a somatoria das Cargas Horarias
            Dim Turmas = (New InovarProfissionalDAL.DAL.TurmaService).DaLista3TurmasCurso(IDTurma, app.Escola.ID)

            Dim IDAno1 As Integer = Turmas(0)
            Dim IDAno2 As Integer = Turmas(1)
            Dim IDAno3 As Integer = Turmas(2)
            Dim listaDisciplinas As List(Of DTODisciplinasCurso) = (New InovarProfissionalDAL.DAL.CursoService).DaCargaHorariaDisciplinaFCT(Ano1:=IDAno1, Ano2:=IDAno2, Ano3:=IDAno3, False)

            'Fazemos a somatoria das horas
            Dim CargaHorariaFCT As Double = 0

            ' Each discipline contributes its three yearly hours. Example: one with 100, 200 and
            ' 300 and another with 0, 0 and 120 give 720. The unary plus has no effect.
            For Each __item In listaDisciplinas
                CargaHorariaFCT += +__item.Horas1Ano + __item.Horas2Ano + __item.Horas3Ano
            Next

            ' The conclusion date here is the latest date found in module grades and FCT records,
            ' not the record's DataCartaCurso used by the full certificate.
            Dim DataConclusao = GetDataConclusao(IDTurma, IdAluno, app.Escola.ID, app.Escola_Profissional.CodigoMISI, app.Config_profissional.AnoCurricular123, session.AnoLectivo.Inteiro, myDto.dtoReport.MyApp.Config_profissional.ConfigOrdemNAturalModulos)

            ' The Using block disposes the report right after AddPage, so AddPage must take what
            ' it needs from the report before returning.
            Using Rep As ReportDocument = New P019_Certificado_Parcial_2022             'com Competencias Tecnicas
                Dim LogosCrystal = RedimensionaLogosCrystal(Rep, app.Escola_Profissional.LogotiposRelatoriosDataTable, 1.45, 4.6, 1, 9.3)
                ' Tables are set by position, so the indices must match the report layout: table 0
                ' holds the logos and table 1 the QR code built from the certificate link.
                Rep.Database.Tables(0).SetDataSource(LogosCrystal)
                Dim dtQRCode As DataTable = InovarServices.EnsinoBasico.ImpressoesService.GetDTQRCode(hab.LinkCertificado)
                Rep.Database.Tables(1).SetDataSource(dtQRCode)

                ' Subreport 0 carries the PIT experience areas; subreport 1 carries the module
                ' table and the FCT totals.
                Rep.Subreports(0).SetFormula("AreasExperienciasDesenvolvidasPIT", hab.AreaExperienciasDesenvolvidasPIT)

                Rep.Subreports(1).Database.Tables(0).SetDataSource(TabImprimir)

                Rep.Subreports(1).SetFormula("CargaHorariaFCT", CargaHorariaFCT.ToString())
                ' The FCT classification is read straight from the record, not from the FCT
                ' variable filled above.
                Rep.Subreports(1).SetFormula("ClassificacaoFCT", hab.Fct.ToString())


                Rep.SetFormula("DataConclusaoCurso", DataConclusao)

                ' Dates pass through To_ddmmyyyy_ZeroPadded and then have their hyphens replaced
                ' by slashes, giving dd/mm/yyyy.
                Rep.SetFormula("DataEmissao", DateAndTime.Now.Date.To_ddmmyyyy_ZeroPadded().Replace("-", "/"))

                Rep.SetFormula("DataNascimento", identAluno.Nascimento.To_ddmmyyyy_ZeroPadded().Replace("-", "/"))

                Rep.SetFormula("Escola", app.Escola_Profissional.NomeImpressao)

                Rep.SetFormula("EstabelecimentoEnsinoCurso", app.Escola_Profissional.NomeImpressao)

                Rep.SetFormula("Fls", TermoFolha.IfZeroReturnEmpty())

                Rep.SetFormula("LocalEmissao", app.Escola_Profissional.EscolaConcelhoFreguesiaImprimir)

                Rep.SetFormula("NomeTitular", Nome)

                Rep.SetFormula("NumeroDocumentoIdentificacao", OutroDocIdent)

                Rep.SetFormula("NumeroLivroTermo", TermoLivro.IfZeroReturnEmpty())

                Rep.SetFormula("OrgaoCompetente", app.Escola.TipoOrgaoGestao)

                Rep.SetFormula("TipoDocumentoIdentificacao", TipoDocIdent)

                Rep.SetFormula("CodigoDocumento", hab.CodigoDocumentoCertificado)
                Rep.SetFormula("NumeroCertificado", hab.NumeroDocumentoCertificado)
                Rep.SetFormula("PasseJovem", hab.PasseJovemCertificado)

                ' Crystal formulas receive the boolean inside single quotes, so the formula yields
                ' the text 'True' or 'False'.
                Rep.DataDefinition.FormulaFields("MostraAreasExperienciasDesenvolvidasPIT").Text = "'" & (Not String.IsNullOrWhiteSpace(hab.AreaExperienciasDesenvolvidasPIT)) & "'"
                Rep.DataDefinition.FormulaFields("IsPDF").Text = $"'{PrePrintCFG.Formato = DownloadContentType.PDF}'"

                ' The region flag is computed from the school's tax number.
                Rep.SetFormula("IsMadeira", EnsinoBasico.Vars.SingularCases.IsMELVAREN(app.Escola.NIF))


                ' Every font in the report is enlarged by 0.5 before the page is added.
                IncreaseAllFontsSize(Rep, 0.5)


                ' The page name is ButtonText and the student's process number joined by an
                ' underscore.
                AddPage(Rep, PrePrintCFG.Formato, $"{NomeReduzidoRelatorio}_{identAluno.NumeroProcesso}")
            End Using


        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds the full 2022 certificate. It re-checks the chosen average, so if it is called with a
    ''' missing or zero average it records the student and returns False. Otherwise it fills a
    ''' layout with five subreports and adds one page.
    ''' </summary>
    Private Function Imprime2022(myDto As MyDTO, MediaCursoDL139 As Boolean, ComModulosMasSemAsNotas As Boolean, NovoModeloImpresso As Boolean, NovoModeloPAFC As Boolean, IDCurso As Integer, NomeCurso As String, PortariaCurso As String,
                             IdMatricula As Integer, IDAluno As Integer, IDTurma As Integer) As Boolean

        Dim session = myDto.dtoReport.MySession
        Dim app = myDto.dtoReport.MyApp
        Dim PrePrintCFG = myDto.dtoReport.PrePrintConfis

        'objectos necessarios
        Dim UtilService As New InovarProfissionalDAL.DAL.UtilService
        Dim ImpressoesService As New InovarProfissionalDAL.DAL.ImpressoesService
        Dim MatriculaService As New InovarProfissionalDAL.DAL.MatriculaService
        Dim CursoService As New InovarProfissionalDAL.DAL.CursoService
        Dim TurmaService As New InovarProfissionalDAL.DAL.TurmaService

        'variaveis que vamos necessitar
        Dim Nome As String = ""
        Dim OutroDocIdent As String = ""
        Dim TipoDocIdent As String = ""
        Dim validadeDocIdent As String = ""
        Dim PAP As Double = 0
        Dim FCT As Double = 0
        Dim TermoLivro As String = ""
        Dim TermoFolha As String = ""
        Dim AnoConclusao As String = ""

        Dim NomeCertif As String = GetNomeCertificacao(NomeCurso)

        Dim hab = New Habilitacao(Habilitacao.Columns.Fk_Matricula, IdMatricula) 'tABELA DAS HABILITACOES

        Dim OkHab As Boolean = True 'devolve valor consoante a media de curso

        'Estudante sem media
        If hab.IsNew = False Then
            If hab.PapHasValue Then
                PAP = hab.Pap
            End If

            If hab.FctHasValue Then
                FCT = hab.Fct
            End If

            If hab.TermoLivro IsNot DBNull.Value Then
                TermoLivro = CStr(hab.TermoLivro)
            End If

            If hab.TermoFolha IsNot DBNull.Value Then
                TermoFolha = CStr(hab.TermoFolha)
            End If

            If hab.AnoLectivoConclusao <> "" Then
                AnoConclusao = CStr(hab.AnoLectivoConclusao) & "/" & CInt(hab.AnoLectivoConclusao) + 1
            End If

            ' Same rule as PrintALL: the DL139 average when that option is chosen, otherwise the
            ' regular average. An absent value or 0 marks the student as having no average.
            If MediaCursoDL139 = True Then
                If hab.MediaCurso_DecLei139HasValue Then
                    If hab.MediaCurso_DecLei139 = 0 Then
                        OkHab = False
                    End If
                Else
                    OkHab = False
                End If
            Else
                If hab.MediaCursoHasValue Then
                    If hab.MediaCurso = 0 Then
                        OkHab = False
                    End If
                Else
                    OkHab = False
                End If
            End If

        Else
            OkHab = False
        End If


        Dim identAluno = New IdentAluno(IDAluno)

        Dim TabImprimir As DataTable = Nothing

        'Imprime Mapa
        If OkHab = False Then

            myDto.AlunosSemMedia.Add($"{identAluno.NumeroProcesso} - {identAluno.Nome}")
            Return False

        Else
            SaveRGPD({IDAluno}.ToList)

            ' The final argument, False, is what distinguishes the full-certificate table from the
            ' partial one.
            TabImprimir = (New InovarServices.Profissional.P019()).ImprimirMapa0192022(IDTurma, IDAluno, app.Escola.ID, PAP, FCT, True, True, app.Config_profissional.AnoCurricular123, False, app.Escola_Profissional.CodigoMISI, NovoModeloPAFC, False)

            Nome = identAluno.Nome

            If identAluno.Id_TipoDocIdentHasValue Then
                TipoDocIdent = UtilService.DaTipoIdentificacao(identAluno.Id_TipoDocIdent, False)
            End If
            If identAluno.OutroDocIdent IsNot DBNull.Value Then
                OutroDocIdent = CStr(identAluno.OutroDocIdent)
            End If

            If identAluno.Data_BiHasValue Then
                Dim DataBilhete = identAluno.Data_Bi
                DataBilhete.ToShortDateString()
            End If
            If identAluno.ValidadeDocIdentHasValue Then
                validadeDocIdent = ", com a data de validade de " & identAluno.ValidadeDocIdent.ToShortDateString()
            End If

            Dim arquivo = If(identAluno.Id_ArquivoHasValue, (New ArquivoIdentificacao(identAluno.Id_Arquivo)).Descr, Nothing)

            '----Vamos buscar classificao Final
            Dim ClassificacaoFinal As Double
            ' Reaching this point implies OkHab held, so the chosen average is stored and nonzero;
            ' ClassificacaoFinal takes it as a plain number.
            If Not hab.IsNew Then


                If MediaCursoDL139 = True Then
                    If hab.MediaCurso_DecLei139HasValue Then
                        ClassificacaoFinal = hab.MediaCurso_DecLei139
                    End If
                Else
                    If hab.MediaCursoHasValue Then
                        ClassificacaoFinal = hab.MediaCurso
                    End If
                End If

            End If

            '--------Vamos buscar o registo de participacao
            Dim DTRegParticip As DataTable = InovarServices.EnsinoBasico.ImpressoesService.GetDTRegistoParticipacao(IDAluno, app.Config.TemProfissional, app.Escola_Profissional.Nome, app.Config_profissional.AnoCurricular123, True, NivelEnsino.CursoProfissionalSecundario)

            If AnoConclusao = "" Then
                AnoConclusao = TurmaService.DaAnoInicioFimCurso(IDTurma)
            End If

            Dim AreaFormacao = RelatoriosHelper.GetAreaFormacao(IDCurso)
            ' Printed as the tuple's first and second items joined by " - ".
            Dim CodigoAreaEducacaoFormacao = AreaFormacao.Item1 & " - " & AreaFormacao.Item2

            '------------- CARGA Horaria FCT-------------------------------
            'Vamos buscar as disciplinas para fazer a somatoria das Cargas Horarias
            Dim Turmas = (New InovarProfissionalDAL.DAL.TurmaService).DaLista3TurmasCurso(IDTurma, app.Escola.ID)

            Dim IDAno1 As Integer = Turmas(0)
            Dim IDAno2 As Integer = Turmas(1)
            Dim IDAno3 As Integer = Turmas(2)
            Dim listaDisciplinas As List(Of DTODisciplinasCurso) = (New InovarProfissionalDAL.DAL.CursoService).DaCargaHorariaDisciplinaFCT(Ano1:=IDAno1, Ano2:=IDAno2, Ano3:=IDAno3, False)

            'Fazemos a somatoria das horas
            Dim CargaHorariaFCT As Double = 0

            For Each __item In listaDisciplinas
                CargaHorariaFCT += +__item.Horas1Ano + __item.Horas2Ano + __item.Horas3Ano
            Next

            '-----------------------
            Dim IDModelo = 46

            Using Rep As ReportDocument = New P019_Certificado_2022             'com Competencias Tecnicas

                Dim LogosCrystal = RedimensionaLogosCrystal(Rep, app.Escola_Profissional.LogotiposRelatoriosDataTable, 1.45, 4.6, 1, 9.3)
                Rep.Database.Tables(0).SetDataSource(LogosCrystal)

                Dim dtQRCode As DataTable = InovarServices.EnsinoBasico.ImpressoesService.GetDTQRCode(hab.LinkCertificado)
                Rep.Database.Tables(1).SetDataSource(dtQRCode)

                'Aprendizagens
                Dim DTAprendizagem = InovarServices.EnsinoBasico.ImpressoesService.GetDTAprendizagem(IDAluno, IDModelo, app.Config.TemProfissional, app.Escola_Profissional.Nome, app.Config_profissional.AnoCurricular123)
                Rep.Subreports(0).Database.Tables(0).SetDataSource(DTAprendizagem)

                ' Each section is shown only when its table is non-null and has rows; the
                ' subreport receives the table either way.
                Rep.DataDefinition.FormulaFields("MostraAprendizagem").Text = $"'{DTAprendizagem IsNot Nothing AndAlso DTAprendizagem.Rows.Count > 0}'"
                'CompetTecnicas
                Rep.Subreports(1).SetFormula("AreasExperienciasDesenvolvidasPIT", hab.AreaExperienciasDesenvolvidasPIT)

                'Cidadania
                Dim dtCidadania As DataTable = InovarServices.EnsinoBasico.ImpressoesService.GetDTCidadania(IDAluno, IDModelo, app.Config.TemProfissional, app.Escola_Profissional.Nome, app.Config_profissional.AnoCurricular123)
                Rep.Subreports(2).Database.Tables(0).SetDataSource(dtCidadania)

                Rep.DataDefinition.FormulaFields("MostraCidadania").Text = $"'{dtCidadania IsNot Nothing AndAlso dtCidadania.Rows.Count > 0}'"

                ' Subreport 3 holds the module table. Its curriculum-complement section is always
                ' hidden and given an empty classification.
                Rep.Subreports(3).Database.Tables(0).SetDataSource(TabImprimir)
                Rep.Subreports(3).DataDefinition.FormulaFields("MostraComplementoCurriculo").Text = $"'{False}'"
                Rep.Subreports(3).SetFormula("ClassificacaoComplementoCurriculo", "")
                Rep.Subreports(3).SetFormula("CargaHorariaFCT", CargaHorariaFCT.ToString())
                Rep.Subreports(3).SetFormula("ClassificacaoFCT", hab.Fct.ToString())

                ' Looks up the student's PAP project title in this class, skipping null titles;
                ' only the first row is used.
                Dim ProjectoPAP = DB.Select(MatriculaAlunoPAP.Columns.Projecto).
                    From(MatriculaAlunoPAP.Schema).
                    Where(MatriculaAlunoPAP.Columns.Fk_Turma).IsEqualTo(IDTurma).
                    And(MatriculaAlunoPAP.Columns.Fk_Aluno).IsEqualTo(IDAluno).
                    And(MatriculaAlunoPAP.Columns.Projecto).IsNotNull.ExecuteDataSet

                Dim projectoDoPAP = ""
                ' Example: a project titled X prints as " - X" after the PAP designation; with no
                ' row the text stays empty.
                If ProjectoPAP.Tables(0).Rows.Count <> 0 Then
                    projectoDoPAP = " - " & CStr(ProjectoPAP.Tables(0).Rows(0).Item(0))
                End If

                Rep.Subreports(3).SetFormula("ClassificacaoPAP", hab.Pap.ToString())
                Rep.Subreports(3).SetFormula("DesignacaoProjetoPAP", projectoDoPAP)

                '------ CLASSIFICACAO EMR --------------------------------
                Dim ClassificacaoEMR As Double = 0

                ' The EMR discipline is identified by internal code "1", and its final
                ' classifications in the third-year class are summed.
                Dim PKDiscEMR As Integer = (New InovarProfissionalDAL.DAL.CursoService).GetPKDisciplinaPeloCodigoInterno("1")

                Dim DTEMRFim = (New InovarProfissionalDAL.DAL.HabilitacaoService).DaListaDisciplinasHabilitacoes(IDAno3, IDAluno, app.Escola.ID, app.Escola_Profissional.CodigoMISI, "")
                ' Example: one matching row with 15 shows "15". No matching row leaves MostraEMR
                ' False and prints "--"; a matching sum of 0 also prints "--".
                Dim mostraEMR As Boolean = DTEMRFim IsNot Nothing AndAlso DTEMRFim.Any(Function(x) x.Pk_Disciplina = PKDiscEMR)
                If mostraEMR Then
                    Dim DTEMR = DTEMRFim.Where(Function(x) x.Pk_Disciplina = PKDiscEMR)
                    ClassificacaoEMR = DTEMR.Sum(Function(x) x.ClassificacaoFinal)
                End If

                Rep.Subreports(3).DataDefinition.FormulaFields("MostraEMR").Text = $"'{mostraEMR}'"
                Rep.Subreports(3).SetFormula("ClassificacaoEMR", If(ClassificacaoEMR = 0, "--", ClassificacaoEMR.ToString()))

                Rep.Subreports(4).Database.Tables(0).SetDataSource(DTRegParticip)
                ' Passed as the raw Double, unlike the older model, which builds a text with the
                ' number spelled out.
                Rep.SetFormula("ClassificacaoFinal", ClassificacaoFinal)
                Rep.SetFormula("CodigoAreaEducacaoFormacao", CodigoAreaEducacaoFormacao)
                Rep.SetFormula("CompetenciasProfissionais", NomeCurso)
                Rep.SetFormula("Curso", NomeCurso)
                ' The conclusion date here comes from the record's DataCartaCurso.
                Rep.SetFormula("DataConclusaoCurso", hab.DataCartaCurso.To_ddmmyyyy_ZeroPadded().Replace("-", "/"))

                Rep.SetFormula("DataEmissao", DateAndTime.Now.Date.To_ddmmyyyy_ZeroPadded().Replace("-", "/"))

                Rep.SetFormula("DataNascimento", identAluno.Nascimento.To_ddmmyyyy_ZeroPadded().Replace("-", "/"))

                Rep.SetFormula("Escola", app.Escola_Profissional.NomeImpressao)

                Rep.SetFormula("EstabelecimentoEnsinoCurso", app.Escola_Profissional.NomeImpressao)

                Rep.SetFormula("Fls", TermoFolha.IfZeroReturnEmpty())

                Rep.SetFormula("LocalEmissao", app.Escola_Profissional.EscolaConcelhoFreguesiaImprimir)

                Rep.SetFormula("NomeTitular", Nome)

                Rep.SetFormula("NumeroDocumentoIdentificacao", OutroDocIdent)

                Rep.SetFormula("NumeroLivroTermo", TermoLivro.IfZeroReturnEmpty())

                Rep.SetFormula("OrgaoCompetente", app.Escola.TipoOrgaoGestao)

                Rep.SetFormula("TipoDocumentoIdentificacao", TipoDocIdent)

                Rep.SetFormula("CodigoDocumento", hab.CodigoDocumentoCertificado)
                Rep.SetFormula("NumeroCertificado", hab.NumeroDocumentoCertificado)
                Rep.SetFormula("PasseJovem", hab.PasseJovemCertificado)


                Rep.DataDefinition.FormulaFields("MostraAreasExperienciasDesenvolvidasPIT").Text = "'" & (Not String.IsNullOrWhiteSpace(hab.AreaExperienciasDesenvolvidasPIT)) & "'"
                Rep.DataDefinition.FormulaFields("IsPDF").Text = $"'{PrePrintCFG.Formato = DownloadContentType.PDF}'"
                ' The DL54 flag depends on the student, on the conclusion year converted with
                ' Utils.CInteger, and on the record's own DL54 field.
                Rep.SetFormula("DL54", CertificadosDiplomasReportsHelper.TemDL54(IDAluno, Utils.CInteger(hab.AnoLectivoConclusao), hab.CertificadoDiplomaDL54))

                Rep.SetFormula("IsMadeira", EnsinoBasico.Vars.SingularCases.IsMELVAREN(app.Escola.NIF))

                IncreaseAllFontsSize(Rep, 0.5)

                AddPage(Rep, PrePrintCFG.Formato, $"{NomeReduzidoRelatorio}_{identAluno.NumeroProcesso}")
            End Using


        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds the pre-2022 certificate. It checks the chosen average as Imprime2022 does, fetches
    ''' the module table and writes the average with its spelled-out form. It then picks one of six
    ''' report classes from the options and fills their formula fields.
    ''' </summary>
    Private Function Imprime(myDto As MyDTO, MediaCursoDL139 As Boolean, ComModulosMasSemAsNotas As Boolean, NovoModeloImpresso As Boolean, NovoModeloPAFC As Boolean, OpcoesCargaModulos As Boolean, IDCurso As Integer, NomeCurso As String, PortariaCurso As String,
                             IDMatricula As Integer, IDAluno As Integer, IDTurma As Integer) As Boolean

        Dim session = myDto.dtoReport.MySession
        Dim app = myDto.dtoReport.MyApp
        Dim PrePrintCFG = myDto.dtoReport.PrePrintConfis

        'objectos necessarios
        Dim UtilService As New InovarProfissionalDAL.DAL.UtilService
        Dim ImpressoesService As New InovarProfissionalDAL.DAL.ImpressoesService
        Dim MatriculaService As New InovarProfissionalDAL.DAL.MatriculaService
        Dim CursoService As New InovarProfissionalDAL.DAL.CursoService
        Dim TurmaService As New InovarProfissionalDAL.DAL.TurmaService

        'variaveis que vamos necessitar
        Dim Nome As String = ""
        Dim OutroDocIdent As String = ""
        Dim TipoDocIdent As String = ""
        Dim validadeDocIdent As String = ""
        Dim PAP As Double = 0
        Dim FCT As Double = 0
        Dim TermoLivro As String = ""
        Dim TermoFolha As String = ""
        Dim AnoConclusao As String = ""

        ' The load-hours option both chooses the report family below and is passed to the module
        ' table query.
        Dim SelectedOptionCarga As Boolean = OpcoesCargaModulos

        Dim nomeCertificacao = GetNomeCertificacao(NomeCurso)

        Dim hab = New Habilitacao(Habilitacao.Columns.Fk_Matricula, IDMatricula) 'Tabela das Habilitacoes

        Dim okHab As Boolean = True 'devolve valor consoante a media de curso

        'Estudante sem media
        If hab.IsNew = False Then
            If hab.PapHasValue Then
                PAP = hab.Pap
            End If

            If hab.FctHasValue Then
                FCT = hab.Fct
            End If

            If hab.TermoLivro IsNot DBNull.Value Then
                TermoLivro = CStr(hab.TermoLivro)
            End If

            If hab.TermoFolha IsNot DBNull.Value Then
                TermoFolha = CStr(hab.TermoFolha)
            End If

            If hab.AnoLectivoConclusao <> "" Then
                AnoConclusao = CStr(hab.AnoLectivoConclusao) & "/" & CInt(hab.AnoLectivoConclusao) + 1
            End If

            If MediaCursoDL139 = True Then
                If hab.MediaCurso_DecLei139HasValue Then
                    If hab.MediaCurso_DecLei139 = 0 Then
                        okHab = False
                    End If
                Else
                    okHab = False
                End If
            Else
                If hab.MediaCursoHasValue Then
                    If hab.MediaCurso = 0 Then
                        okHab = False
                    End If
                Else
                    okHab = False
                End If
            End If

        Else
            okHab = False
        End If


        Dim identAluno = New IdentAluno(IDAluno)

        'trata estudante sem media
        If okHab = False Then
            myDto.AlunosSemMedia.Add($"{identAluno.NumeroProcesso} - {identAluno.Nome}")
            Return False
        End If

        ' Logged only after the average check, so skipped students leave no access entry.
        SaveRGPD({IDAluno}.ToList)

        ' The module order setting, the load-hours option and the no-grades option all shape the
        ' table placed in subreport 0.
        Dim dtToPrint As DataTable = ImpressoesService.ImprimirMapa019(IDTurma, IDAluno, app.Escola.ID, PAP, FCT, app.Config_profissional.ConfigOrdemNAturalModulos, SelectedOptionCarga, app.Config_profissional.AnoCurricular123, ComModulosMasSemAsNotas, app.Escola_Profissional.CodigoMISI, NovoModeloPAFC)

        Nome = identAluno.Nome
        If identAluno.Id_TipoDocIdentHasValue Then
            TipoDocIdent = UtilService.DaTipoIdentificacao(identAluno.Id_TipoDocIdent, False)
        End If
        If identAluno.OutroDocIdent IsNot DBNull.Value Then
            OutroDocIdent = CStr(identAluno.OutroDocIdent)
        End If

        If identAluno.Data_BiHasValue Then
            Dim DataBilhete = identAluno.Data_Bi
            DataBilhete.ToShortDateString()
        End If
        If identAluno.ValidadeDocIdentHasValue Then
            validadeDocIdent = ", com a data de validade de " & identAluno.ValidadeDocIdent.ToShortDateString()
        End If

        Dim arquivo = If(identAluno.Id_ArquivoHasValue, (New ArquivoIdentificacao(identAluno.Id_Arquivo)).Descr, Nothing)

        'Vamos buscar classificao Final
        Dim ClassificacaoFinal As String = ""
        Dim splitMedia As String() = Nothing
        If Not hab.IsNew Then


            ' The average text is split on a comma if it contains one, otherwise on a period.
            ' Example: 14.5 becomes the number as CStr renders it, followed by "(" +
            ' PorExtenso2(14) + " vírgula " + PorExtenso2(5) + ")". A whole 16 becomes "16 (" +
            ' PorExtenso2(16) + ")".
            If MediaCursoDL139 = True Then
                If hab.MediaCurso_DecLei139HasValue Then
                    If InStr(hab.MediaCurso_DecLei139.ToString, ",") <> 0 Then
                        splitMedia = Split(CStr(hab.MediaCurso_DecLei139), ",")
                    Else
                        splitMedia = Split(CStr(hab.MediaCurso_DecLei139), ".")
                    End If
                    If splitMedia.Length = 1 Then
                        ClassificacaoFinal = CStr(hab.MediaCurso_DecLei139) & " " & "(" & UtilService.PorExtenso2(CInt(hab.MediaCurso_DecLei139)) & ")"
                    Else
                        ClassificacaoFinal = CStr(hab.MediaCurso_DecLei139) & " " & "(" & UtilService.PorExtenso2(CInt(splitMedia(0))) & " vírgula " & UtilService.PorExtenso2(CInt(splitMedia(1))) & ")"
                    End If
                End If
            Else
                If hab.MediaCursoHasValue Then
                    If InStr(hab.MediaCurso.ToString, ",") <> 0 Then
                        splitMedia = Split(CStr(hab.MediaCurso), ",")
                    Else
                        splitMedia = Split(CStr(hab.MediaCurso), ".")
                    End If
                    If splitMedia.Length = 1 Then
                        ClassificacaoFinal = CStr(hab.MediaCurso) & " " & "(" & UtilService.PorExtenso2(CInt(hab.MediaCurso)) & ")"
                    Else
                        ClassificacaoFinal = CStr(hab.MediaCurso) & " " & "(" & UtilService.PorExtenso2(CInt(splitMedia(0))) & " vírgula " & UtilService.PorExtenso2(CInt(splitMedia(1))) & ")"
                    End If
                End If
            End If
        End If


        If AnoConclusao = "" Then
            AnoConclusao = TurmaService.DaAnoInicioFimCurso(IDTurma)
        End If

        ' Declared outside the Using block so that one of six classes can be assigned before the
        ' shared block disposes it.
        Dim Rep As ReportDocument = Nothing

        'consoante o tipo de mapa de impressão, opta por 1 de 6 relatorios possiveis
        If SelectedOptionCarga OrElse ComModulosMasSemAsNotas Then
            If NovoModeloImpresso Then
                Rep = New P019b_N_Certificado 'com Carga horaria
            ElseIf NovoModeloPAFC Then
                Rep = New P019b_N_2020_Certificado 'com Carga horaria
            Else
                Rep = New P019b_Certificado 'com Carga horaria
            End If
        Else
            If NovoModeloImpresso Then
                Rep = New P019_N_Certificado 'sem Carga horaria
            ElseIf NovoModeloPAFC Then
                Rep = New P019_N_2020_Certificado 'sem Carga horaria
            Else
                Rep = New P019_Certificado 'sem Carga horaria
            End If
        End If

        Using Rep
            Dim LogosCrystal = RedimensionaLogosCrystal(Rep, app.Escola_Profissional.LogotiposRelatoriosDataTable, 1.45, 4.6, 1, 9.3)
            Rep.Database.Tables(0).SetDataSource(LogosCrystal)

            ' The module table always goes to subreport 0; with the PAFC model, subreport 1 also
            ' takes the participation record.
            Rep.Subreports(0).Database.Tables(0).SetDataSource(dtToPrint)

            If NovoModeloPAFC Then
                Dim MostraCaderniodeRegistoParticipacao As Boolean = True

                Dim AreaFormacao = RelatoriosHelper.GetAreaFormacao(IDCurso)
                Dim CodigoAreaEducacaoFormacao = AreaFormacao.Item1 & " - " & AreaFormacao.Item2
                Rep.DataDefinition.FormulaFields("AreaEducForm").Text = CodigoAreaEducacaoFormacao.ToCrystal(True)

                Dim DTRegParticip As DataTable = InovarServices.EnsinoBasico.ImpressoesService.GetDTRegistoParticipacao(IDAluno, app.Config.TemProfissional, app.Escola_Profissional.Nome, app.Config_profissional.AnoCurricular123, True, NivelEnsino.CursoProfissionalSecundario)
                Rep.Subreports(1).Database.Tables(0).SetDataSource(DTRegParticip)
                ' The participation section is included only when the record has rows.
                MostraCaderniodeRegistoParticipacao = DTRegParticip.Rows.Count > 0
                Rep.DataDefinition.FormulaFields("IncluirRegistoParticipacao").Text = $"'{MostraCaderniodeRegistoParticipacao}'"
            End If

            ' Formula texts are wrapped in single quotes to form Crystal string literals; only the
            ' school, student and course names pass through FazTexto first.
            Rep.DataDefinition.FormulaFields("Escola").Text = $"'{UtilsProfissional.FazTexto(app.Escola_Profissional.NomeImpressao)}'"
            Rep.DataDefinition.FormulaFields("Titular_Orgao_Admn").Text = $"'{app.Escola.NomeOrgaoGestao}'"
            Rep.DataDefinition.FormulaFields("Cargo_Titular_Orgao_Admn").Text = $"'{app.Escola.TipoOrgaoGestao}'"
            Rep.DataDefinition.FormulaFields("Aluno").Text = $"'{UtilsProfissional.FazTexto(Nome)}'"
            Rep.DataDefinition.FormulaFields("Doc_Aluno").Text = $"'{TipoDocIdent}'"
            Rep.DataDefinition.FormulaFields("Num_Doc_Aluno").Text = $"'{OutroDocIdent}'"
            Rep.DataDefinition.FormulaFields("ValidadeBI").Text = $"'{validadeDocIdent}'"
            Rep.DataDefinition.FormulaFields("Ano_Conclusao").Text = $"'{AnoConclusao}'"
            Rep.DataDefinition.FormulaFields("Curso").Text = $"'{UtilsProfissional.FazTexto(NomeCurso)}'"
            Rep.DataDefinition.FormulaFields("CertificacaoProfissional").Text = $"'{nomeCertificacao}'"
            Rep.DataDefinition.FormulaFields("PortariaCurso").Text = $"'{PortariaCurso}'"
            Rep.DataDefinition.FormulaFields("Classif_Final").Text = $"'{ClassificacaoFinal}'"
            Rep.DataDefinition.FormulaFields("Localidade").Text = $"'{app.Escola_Profissional.EscolaConcelhoFreguesiaImprimir}'"
            ' Day, month name and year are taken from the clock at print time.
            Rep.DataDefinition.FormulaFields("Dia").Text = $"'{Now.Day}'"
            Rep.DataDefinition.FormulaFields("Mes").Text = $"'{UtilService.DaNomeMes(DateTime.Now.Month, False, True)}'"
            Rep.DataDefinition.FormulaFields("Ano").Text = $"'{Now.Year}'"
            Rep.DataDefinition.FormulaFields("CargoDireccao").Text = $"'{app.Escola.TipoOrgaoGestao}'"
            Rep.DataDefinition.FormulaFields("CargoServicosAdministrativos").Text = $"'{app.Escola.TipoChefeServicosAdministrativos}'"

            If ComModulosMasSemAsNotas = True Then
                ' If with two arguments returns the first when it is not Nothing, so the formula
                ' text becomes True.
                Rep.Subreports(0).DataDefinition.FormulaFields("EscondeNotasModulos").Text = If(CStr(True), "")
            End If

            If (NovoModeloImpresso OrElse NovoModeloPAFC) Then
                ' The book line is written only for the newer models, and only when both numbers
                ' are present and not "0" after trimming. Example: book 3, sheet 12 gives "Consta
                ' do Livro de Termos nº 3, fls. 12.".
                If Not {"", "0"}.Contains(Trim(TermoLivro)) AndAlso Not {"", "0"}.Contains(Trim(TermoFolha)) Then
                    Rep.DataDefinition.FormulaFields("LivroTermos").Text = $"'Consta do Livro de Termos nº {TermoLivro}, fls. {TermoFolha}.'"
                End If

            End If

            AddPage(Rep, PrePrintCFG.Formato, $"{NomeReduzidoRelatorio}_{identAluno.NumeroProcesso}")
        End Using
        'print
        Return True
    End Function

    ''' <summary>
    ''' Returns the latest date among the student's grade dates in OPF-component modules and the
    ''' three yearly FCT dates, formatted as dd/mm/yyyy. Strings that fail to parse are skipped, and
    ''' with no dates at all the result is empty.
    ''' </summary>
    Private Function GetDataConclusao(idTurma As Integer, idAluno As Integer, escolaId As Integer, codigoMISI As String, anoCurricular123 As Boolean, anoLetivoInteiro As Integer, configOrdemNAturalModulos As Boolean) As String
        Dim Resultado As String = ""
        Dim cds As New List(Of Date)

        ' Only disciplines whose component is OPF contribute module dates; each module's DataNota
        ' is parsed with the current culture.
        For Each dto As DTODisciplinasHabilitacoes In (New InovarProfissionalDAL.DAL.HabilitacaoService).DaListaDisciplinasHabilitacoes(idTurma, idAluno, escolaId, codigoMISI, "").Where(Function(x) x._FKComponenteFormacao = ComponenteFormacao.OPF)
            Dim mods As List(Of DTOMatriculaDeAlunoEmModulo) = (New InovarProfissionalDAL.DAL.MatriculaService).DaModulosMatriculaDisciplinaDosAnosTurmas(dto.PK_LinhaMatricula, dto.Pk_OfertaCurricular, idAluno, dto.Pk_Disciplina, True, anoCurricular123)
            For Each mod_ In mods
                Dim date1 As Date
                If Date.TryParse(mod_.DataNota, date1) Then
                    cds.Add(date1)
                End If
            Next
        Next

        ' Each FCT row can add up to three dates, one per curricular year.
        For Each dto In (New TurmaWebService).DaListaAlunosParaAvaliacaoFCT(idTurma, escolaId, {idAluno}.ToList, False)
            Dim _1 As Date
            If Date.TryParse(dto.Data_1Ano, _1) Then
                cds.Add(_1)
            End If
            Dim _2 As Date
            If Date.TryParse(dto.Data_2Ano, _2) Then
                cds.Add(_2)
            End If
            Dim _3 As Date
            If Date.TryParse(dto.Data_3Ano, _3) Then
                cds.Add(_3)
            End If
        Next

        If cds.Count > 0 Then
            ' Max picks the latest date whatever the list order, and the result gets the same
            ' slash formatting as the printed dates.
            Resultado = $"{cds.Max.To_ddmmyyyy_ZeroPadded.Replace("-", "/")}"
        End If
        Return Resultado
    End Function

    ''' <summary>
    ''' Empty or whitespace names give an empty string. Otherwise the name is passed to ReplaceMany
    ''' together with "" and the listed title prefixes.
    ''' </summary>
    Private Function GetNomeCertificacao(nomeCurso As String) As String
        Dim Resultado As String
        If String.IsNullOrWhiteSpace(nomeCurso) Then
            Resultado = ""
        Else
            Resultado = nomeCurso.ReplaceMany(
                "",
                "Técnico de ",
                "Curso Tecnológico de ",
                "Técnico em ",
                "Técnico "
            )
        End If
        Return Resultado
    End Function

    ''' <summary>
    ''' Runs after PrintALL. With one selected enrolment and a skipped student, it warns and returns
    ''' without calling Publish, so PDF keeps its previous value. With several enrolments, it warns
    ''' once (all skipped, or a list of those skipped) and still publishes whatever pages were
    ''' added.
    ''' </summary>
    Private Sub Finish(myDto As MyDTO)
        If myDto.AlunosSemMedia.Any Then
            ' The count is read from the session's Matriculas when Finish runs.
            Dim qtm = myDto.dtoReport.MySession.Report.Matriculas.Count
            If qtm = 1 Then
                MyMsg.W("Não é possível imprimir o certificado para este(a) aluno(a), porque não tem média final de curso.", "Impressões")
                HideWarningMessage()
                Return
            Else
                ' Example: three enrolments with all three skipped give the "nenhum aluno"
                ' message; with one of three skipped, the list names just that student.
                If qtm = myDto.AlunosSemMedia.Count Then
                    MyMsg.W("Não é possível imprimir o certificado, porque nenhum aluno tem média final de curso.", "Impressões")

                ElseIf myDto.dtoReport.MySession.Report.Matriculas.Count > 1 Then
                    MyMsg.W($"Não é possível imprimir o certificado para os seguintes alunos, por não terem média final de curso:{System.Environment.NewLine}{String.Join(System.Environment.NewLine, myDto.AlunosSemMedia)}", "Impressões")
                End If
            End If
            HideWarningMessage()
        End If

        ' The result is stored in _pdf for the PDF property, using the send flag stored earlier.
        _pdf = Publish(_send, myDto.dtoReport.PrePrintConfis, True)
    End Sub

    ''' <summary>
    ''' Stays Nothing until a Finish run reaches Publish.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


    ''' <summary>
    ''' Writes one access log entry for the given students. It records the identification-number
    ''' attribute, the caller's IP, the report as ButtonText plus "-Certificado", and the current
    ''' user.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))
        Dim listaAtributos = {"Número Identificação"}.ToList
        Dim listaEntidades = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim Logs As New List(Of RGPD_Log)
        Dim tipo = $"{NomeReduzidoRelatorio}-{NomeExtensoRelatorio}"
        Logs.Add(
            RGPD_Helper.BuildLog(InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me), tipo, listaEntidades, listaAtributos, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User))
        )
        If Logs.Any Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(Logs)
        End If
    End Sub
End Class
