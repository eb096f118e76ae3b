' Builds the school-pass enrolment declaration as a report button. A click reads the student and
' class chosen in the session and opens an options dialog. The dialog then calls back one of the
' private Print overloads with the chosen format and pass reasons. That overload turns the choices
' into per-student option records and hands them, with a MyData snapshot, to a background task.
' The task resolves enrolment IDs, adds a report page per matched enrolment and logs the personal
' data printed, and its second delegate publishes the collected pages into _pdf.
Imports InovarServices
Imports MembershipRolesProfiles.RGPD
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions

Public Class EB151
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Parameterless form: the flag is False, so Print() takes the JOpcoesDeclaracaoPasseEscolar
    ''' path.
    ''' </summary>
    Sub New()
        Me.New(False)
    End Sub

    ''' <summary>
    ''' The flag decides which options dialog Print() opens. The click action is bound to the
    ''' private Print(), so a button click and Print(send) both end in the same code.
    ''' </summary>
    Sub New(veioDoMenuIdentificacao As Boolean)
        ' ButtonText is later fed back into NomeReduzidoRelatorio and printed as the report ID on
        ' every page.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB151")
        Me.ButtonToolTip = "Declaração de Matrícula - Passe Escolar (4_18@escola.tp)"
        _veioDoMenuIdentificacao = veioDoMenuIdentificacao
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Passes ButtonText, already built by the same helper in the constructor, through the
            ' helper a second time.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stays True unless Print(send) is called; a later plain click publishes with whatever value
    ''' was set last.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Set to Nothing when nothing is selected, and replaced by DoFinalWork when the background
    ''' task finishes.
    ''' </summary>
    Dim _pdf() As Byte
    ''' <summary>
    ''' _entUtilizador, _ip and _vista are captured in Print(data, dadosOpcoes) before the
    ''' background task starts, and read by SaveRGPDLog inside it.
    ''' </summary>
    Dim _entUtilizador As RGPD_LOG_Entidade
    Dim _ip As String
    Dim _vista As String
    ''' <summary>
    ''' Both IDs are copied from the session in Print(); zero means nothing was chosen.
    ''' </summary>
    Dim _fkAlunoSeleccionado As Integer
    Dim _fkTurma As Integer
    Dim _anoLectivoInteiro As Integer
    Dim _appItemTurma As AppItem
    Dim _veioDoMenuIdentificacao As Boolean

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Stores the flag first so DoFinalWork publishes with it once the dialog's callback has
        ' run.
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Niveis de ensino do relatório
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Os dados que o relatório vai usar
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ht As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value starts as False, so the dictionary has one key per enum
            ' member; only class and student are then marked as needed.
            For Each need As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ht(need) = False
            Next
            ht(ReportDataNeeded.Turma) = True
            ht(ReportDataNeeded.Aluno) = True
            Return ht
        End Get
    End Property

    Private Sub Print()
        Dim mySession = SessionHelper.GetFromSession()
        ' Merges students picked elsewhere with the session's single student and drops zeros. For
        ' example, an empty helper list plus session student 0 gives an empty list, so only real
        ' IDs reach the check below.
        Dim FKs_Alunos As List(Of Integer) = ReportingHelper.FKs_Alunos.Concat({mySession.Report.FK_Aluno}).ToList()
        FKs_Alunos.RemoveAll(Function(x) x = 0)
        _fkTurma = mySession.Report.FK_Turma
        _fkAlunoSeleccionado = mySession.Report.FK_Aluno

        ' The warning appears only when there is no student list, class or student; any one of
        ' them is enough to continue.
        If FKs_Alunos.Count = 0 AndAlso _fkTurma = 0 AndAlso _fkAlunoSeleccionado = 0 Then
            _pdf = Nothing
            MyMsg.W("Tem que selecionar o(s) aluno(s) e/ou a turma.")
        Else
            _appItemTurma = mySession.Report.AppItemTurma
            _anoLectivoInteiro = mySession.AnoLectivo.Inteiro

            ' Both dialogs get Print as their callback; VB picks the overload whose signature
            ' matches the delegate type of OpccoesEscolhidas.
            If _veioDoMenuIdentificacao Then
                Using form As New JImprimeEB125()
                    form.OpccoesEscolhidas = AddressOf Print
                    form.ShowDialog()
                End Using
            Else
                Dim appHelper = ApplicationHelper.GetFromApplication()
                ' Lists the class's students, then sorts the list in place by name, order or
                ' process number according to the app config.
                Dim items = (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout()).DaListaAlunosTurma(mySession.Report.FK_Turma, False)
                Utils.SetStudentsSorted(items, Function(x) x.NomeAluno, Function(x) x.Ordem, Function(x) x.Processo, appHelper.Config.OrdenarPautaAlfabeticamente, appHelper.Config.NumPautaTurmaProcesso)

                Dim dados = New List(Of DadosAmbitoServicoTransporteEscolar)
                For Each item In items
                    ' NumeroOrdem shows the process number when the config numbers the class by
                    ' process, otherwise the class order number.
                    dados.Add(New DadosAmbitoServicoTransporteEscolar() With {
                              .IdAluno = item.PK_Aluno,
                              .IdMatricula = item.FK_Matricula,
                              .NomeAluno = item.NomeAluno,
                              .NumeroOrdem = If(appHelper.Config.NumPautaTurmaProcesso, item.Processo, item.Ordem)
                              })
                Next

                Using form As New JOpcoesDeclaracaoPasseEscolar()
                    form.OpccoesEscolhidas = AddressOf Print
                    form.PopulateForm(dados, _fkAlunoSeleccionado)
                    form.ShowDialog()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Callback for the dialog that already supplies one options record per student.
    ''' </summary>
    Private Sub Print(extensao As String, formato As DownloadContentType, dados As List(Of DadosAmbitoServicoTransporteEscolar))
        Dim data As PrePrintDTO = GetPrePrintDTO(extensao, formato)
        Print(data, dados)
    End Sub

    Private Sub Print(extensao As String, formato As DownloadContentType,
                      resideMenos3KmEstabelecimentoEnsino As Boolean,
                      resideMenos4KmEstabelecimentoEnsino As Boolean,
                      frequentaCursoNoturno As Boolean,
                      resideAreasServidasTransportesUrbanosSuburbanosRegioesLisboaPorto As Boolean,
                      outro As Boolean,
                      textoOutro As String)
        Dim data As PrePrintDTO = GetPrePrintDTO(extensao, formato)

        ' This default value is overwritten by every branch below.
        Dim motivo = New DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar()
        Dim outroTexto As String = ""
        ' The flags are tested in a fixed priority and only the first True one counts. With both 3
        ' km and night course checked, ResideMenos3Km wins. Other needs non-empty text; Other with
        ' empty text falls through to SemMotivo.
        If resideMenos3KmEstabelecimentoEnsino Then
            motivo = DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.ResideMenos3Km
        ElseIf resideMenos4KmEstabelecimentoEnsino Then
            motivo = DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.ResideMenos4Km
        ElseIf frequentaCursoNoturno Then
            motivo = DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.FrequentaCursoNoturno
        ElseIf resideAreasServidasTransportesUrbanosSuburbanosRegioesLisboaPorto Then
            motivo = DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.ResideAreasTransportesLisboaPorto
        ElseIf outro AndAlso Not String.IsNullOrEmpty(textoOutro) Then
            motivo = DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.OutroMotivo
            outroTexto = textoOutro
        Else
            motivo = DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.SemMotivo
        End If
        ' This path yields exactly one option record, for the session student only, with no
        ' enrolment ID yet; PrintReport fills that in.
        Dim dados As List(Of DadosAmbitoServicoTransporteEscolar) = {
            New DadosAmbitoServicoTransporteEscolar() With {
                .IdAluno = _fkAlunoSeleccionado,
                .OpcaoMotivo = motivo,
                .OutroMotivo = outroTexto
            }
        }.ToList()

        Print(data, dados)
    End Sub

    Private Function GetPrePrintDTO(extensao As String, formato As DownloadContentType) As PrePrintDTO
        Return New PrePrintDTO() With {
            .Extensao = extensao,
            .Formato = formato
        }
    End Function

    Private Sub Print(data As PrePrintDTO, dadosOpcoes As List(Of DadosAmbitoServicoTransporteEscolar))
        ' An empty list does nothing: no task runs and _pdf keeps its previous value.
        If dadosOpcoes.Any() Then
            _entUtilizador = RGPD_Helper.GetEntidadeUtilizador
            _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
            ' The view label combines the short and long report names for the RGPD log.
            _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"

            Dim asyncTask As New ASyncTask
            Dim Ids_Alunos As New List(Of Integer)

            ' Duplicate student IDs collapse here, so MyData holds each student once.
            Ids_Alunos = dadosOpcoes.Select(Function(x) x.IdAluno).Distinct().ToList()

            ' MyData snapshots class, format, extension, school year and app, so the background
            ' work does not depend on later session changes.
            Dim myData = New MyData(Ids_Alunos, _fkTurma, data.Formato, data.Extensao, _anoLectivoInteiro, _appItemTurma)
            ' PrintReport is passed as the work and DoFinalWork as the second delegate; publishing
            ' uses the pages that GenerateReport added through AddPage.
            asyncTask.Run(Sub() PrintReport(myData, dadosOpcoes),
                          Sub() DoFinalWork(myData))
        End If
    End Sub

    Private Sub PrintReport(myData As MyData, dadosOpcoes As List(Of DadosAmbitoServicoTransporteEscolar))
        If myData IsNot Nothing AndAlso dadosOpcoes.Any() Then
            Dim idsAlunos As New List(Of Integer)

            Dim Ids_Matriculas As New Dictionary(Of Integer, Integer)

            idsAlunos = dadosOpcoes.Select(Function(x) x.IdAluno).Distinct().ToList()
            ' The returned dictionary is keyed by enrolment ID, with the student ID as the value,
            ' as the loop below reads it.
            Ids_Matriculas = InovarServices.EnsinoBasico.Impressao.EB151.Service.GetIdsMatriculas(idsAlunos, _fkTurma, myData.AnoLectivo, myData.App)

            If Ids_Matriculas IsNot Nothing Then
                ' A student with two enrolments, for example {501→7, 502→7}, gets two pages. Find
                ' returns the same options record both times, and its IdMatricula is overwritten
                ' before each GenerateReport call. Students absent from the dictionary get no
                ' page.
                For Each matricula In Ids_Matriculas
                    Dim opcoesAluno = dadosOpcoes.Find(Function(x) x.IdAluno = matricula.Value)
                    If opcoesAluno IsNot Nothing Then
                        opcoesAluno.IdMatricula = matricula.Key
                        GenerateReport(myData, opcoesAluno)
                    End If
                Next

                ' Logs the dictionary's student IDs, which can repeat; SaveRGPDLog removes
                ' duplicates. A Nothing result skips both the pages and the log.
                SaveRGPDLog(Ids_Matriculas.Values)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Gera o relatório criado, preparando para que o PrintReports da class mãe possa fazer o resto do trabalho.
    ''' </summary>
    ''' <param name="data"></param>
    Private Sub GenerateReport(data As MyData, dadosOpcoes As DadosAmbitoServicoTransporteEscolar)
        ' Maps the single enum choice back to the report's flags. At most one is True, and
        ' SemMotivo leaves all of them False. TextoOutro is kept only for OutroMotivo, so stale
        ' text cannot print under another reason.
        Dim motivosAmbito = New Relatorios.Alunos.EB151.MotivosAmbitoServicoTransporteEscolar() With {
            .ResideMenos3KmEstabelecimentoEnsino = dadosOpcoes.OpcaoMotivo = DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.ResideMenos3Km,
            .ResideMenos4KmEstabelecimentoEnsino = dadosOpcoes.OpcaoMotivo = DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.ResideMenos4Km,
            .FrequentaCursoNoturno = dadosOpcoes.OpcaoMotivo = DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.FrequentaCursoNoturno,
            .ResideAreasServidasTransportesUrbanosSuburbanosRegioesLisboaPorto = dadosOpcoes.OpcaoMotivo = DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.ResideAreasTransportesLisboaPorto,
            .Outro = dadosOpcoes.OpcaoMotivo = DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.OutroMotivo,
            .TextoOutro = If(dadosOpcoes.OpcaoMotivo = DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.OutroMotivo, dadosOpcoes.OutroMotivo, "")
        }

        ' Per-page data is fetched by student and enrolment, so two enrolments of one student can
        ' print different class or course details.
        Dim dados As InovarServices.EnsinoBasico.Impressao.EB151.Dados = InovarServices.EnsinoBasico.Impressao.EB151.Service.GetDados(data.App, dadosOpcoes.IdAluno, dadosOpcoes.IdMatricula, data.ClassID, data.AnoLectivo)

        Using report As New Relatorios.Alunos.EB151.Relatorio(dados.TurmaFinanciada, motivosAmbito)
            ' TipoDocIdent falls back to "Doc." and always ends with a colon: a blank value gives
            ' "Doc.:" and "BI" gives "BI:". CodigoPostal joins three parts, so 1000, 001 and
            ' Lisboa give "1000-001 Lisboa". DataEmissaoDoc is left as a blank date pattern. Data
            ' uses the print locality, or the council when that trims to empty, followed by
            ' today's date in long Portuguese form.
            Dim f As New Relatorios.Alunos.EB151.Formula With {
                .NomePasse = "4_18@escola.tp",
                .NomeAluno = dados.Nome,
                .TipoDocIdent = If(String.IsNullOrWhiteSpace(dados.TipoDocIdent), "Doc.", dados.TipoDocIdent) & ":",
                .NumBI = dados.DocIdent,
                .DataNascimento = dados.Nascimento.To_ddmmyyyy_ZeroPadded,
                .DataEmissaoDoc = "__/__/____",
                .MoradaAluno = dados.Morada,
                .Freguesia = dados.Freguesia,
                .Concelho = dados.Concelho,
                .CodigoPostal = "{0}-{1} {2}".FormatWith(dados.CP4, dados.CP3, dados.CPLocalidade),
                .AnoEscolar = dados.Ano,
                .AnoLetivo = data.MySession.AnoLectivo.Texto,
                .Curso = dados.Curso,
                .NomeEscola = data.MyApp.Escola.NomeImpressao,
                .CodigoEscola = data.MyApp.Escola.CodigoMISI,
                .MoradaAtividadesLetivas = data.MyApp.Escola.Morada,
                .FreguesiaEscola = data.MyApp.Escola.Freguesia,
                .ConcelhoEscola = data.MyApp.Escola.Concelho,
                .CodigoPostalEscola = data.MyApp.Escola.CodigoPostal,
                .TelfEscola = data.MyApp.Escola.Telefone,
                .FaxEscola = data.MyApp.Escola.Fax,
                .EmailEscola = data.MyApp.Escola.Email,
                .Data = "{0}, {1}".FormatWith(If((Trim(data.MyApp.Escola.LocalidadeImpressao)) = "", data.MyApp.Escola.Concelho, data.MyApp.Escola.LocalidadeImpressao), Now.ToLongStringPortuguese),
                .IDRelatorio = Me.ButtonText,
                .beneficiarioEscalaoAaccaoSocial = dados.ASE_EscalaoA,
                .beneficiarioEscalaoBaccaoSocial = dados.ASE_EscalaoB,
                .NaoPreencherAse = dados.NaoPreencherASE
                }

            ' The report takes a list, which here holds the single formula record for this page.
            Dim formulas As New List(Of Relatorios.Alunos.EB151.Formula)
            formulas.Add(f)

            report.SetToReport(formulas)

            ' Adds the page to the button's accumulated output before End Using disposes the
            ' report; DoFinalWork later publishes all added pages together.
            AddPage(report, data.Tipo, False)
        End Using
    End Sub

    ''' <summary>
    ''' Publishes every page added so far using the send flag, format, extension and short report
    ''' name, and stores the returned bytes for the PDF property.
    ''' </summary>
    Private Sub DoFinalWork(data As MyData)

        'Gestão do PDF final
        _pdf = PublishWithFileName(_send, data.Tipo, data.Extensao, NomeReduzidoRelatorio, False)

    End Sub

    ''' <summary>
    ''' Distinct keeps a student listed under several enrolments from being logged more than once.
    ''' The three change labels name the personal data the page prints: birth date, identity
    ''' document and address.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        'Grava Dados RGPD
        If idsAlunos.HasItems Then
            Dim changes = {"Data de nascimento", "Doc. Ident", "Morada"}.ToList()
            RGPD_Helper.SaveRGPDLog(
                RGPD_Helper.BuildLog(_ip, _vista, idsAlunos.Distinct.ToList.GetEntidadeFromAlunos, changes, _entUtilizador)
                )
        End If

    End Sub

#Region "ALEMS"
    ''' <summary>
    ''' Values are fixed at construction, so the background task works on a snapshot of the session
    ''' choices. App starts as Galmelio, but the constructor always overwrites it.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport
        Public Property RegistrysID As New Dictionary(Of Integer, Integer)
        Public ReadOnly Property StudentsID As List(Of Integer)
        Public ReadOnly Property ClassID As Integer
        Public ReadOnly Property Tipo As DownloadContentType
        Public ReadOnly Property Extensao As String
        Public ReadOnly Property AnoLectivo As Integer
        Public Property App As AppItem = AppItem.Galmelio

        ''' <summary>
        ''' Assigns the read-only properties through their underscore-prefixed backing fields, which
        ''' VB generates for auto-properties.
        ''' </summary>
        Public Sub New(studentsID As List(Of Integer), classID As Integer, tipo As DownloadContentType, extensao As String, anoLectivo As Integer, app As AppItem)
            _StudentsID = studentsID
            _ClassID = classID
            _Tipo = tipo
            _Extensao = extensao
            _AnoLectivo = anoLectivo
            Me.App = app
        End Sub
    End Class
#End Region

End Class
