' Builds the support-lesson report for one pupil or for all listed pupils and outputs it as a PDF.
' Print gathers the pre-print options: all pupils, attachments, recorded difficulties, and one
' period picker chosen by configuration. It then opens PrePrint with GeraRelatorio as the
' callback. GeraRelatorio works out the epoch id, period label and date range, then takes the
' pupil list from ReportingHelper and hands it to Imprime. Imprime adds one page per pupil that
' has data and publishes the pages together into _pdf, honouring the _send flag.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico

Public Class EB121
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True, so a plain button click publishes with send True; only Print(send) changes
    ''' it, and the value stays for later clicks.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Shared by Print, to decide which period option to offer, and by GeraRelatorio and Imprime,
    ''' for the active epoch and the per-record report check.
    ''' </summary>
    Private _sApoios As New ApoiosService

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB121")
        Me.ButtonToolTip = "Relatório Apoio - Aulas Apoio"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "Interface"
    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the flag and then runs the same flow as a click; because the field is not reset, a
    ''' later click reuses this value.
    ''' </summary>
    Public Overloads Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) _
        Implements IAmReportButton.NeededData
        Get
            ' Seeds every ReportDataNeeded value with False so each key exists, then marks only
            ' Turma as needed.
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each n In [Enum].GetValues(GetType(ReportDataNeeded))
                result(CType(n, ReportDataNeeded)) = False
            Next
            result(ReportDataNeeded.Turma) = True
            Return result
        End Get
    End Property

#End Region

    Private Overloads Sub Print()
        Dim session = SessionHelper.GetFromSession()
        ' Each tuple pairs a PrePrint option with its arguments; each SimNao entry carries a
        ' caption and a setter that writes the yes/no answer onto the PrePrintDTO later passed to
        ' GeraRelatorio.
        Dim afterPrintConfigs = {
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TodosAlunos, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.SimNao, New Object() {"Incluir anexos", New Action(Of Boolean, PrePrintDTO)(Sub(x As Boolean, opcoes As PrePrintDTO) opcoes.ComAnexos = x)}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.SimNao, New Object() {"Incluir informação registada nas dificuldades", New Action(Of Boolean, PrePrintDTO)(Sub(x As Boolean, opcoes As PrePrintDTO) opcoes.IncluirDificuldadeRegistadaNasDificuldades = x)})
        }.ToList()
        ' Exactly one period option is appended: the epoch picker for the session year when epochs
        ' are configured, otherwise moments when the school uses semesters that year, otherwise
        ' the term.
        If _sApoios.TemEpocasConfiguradas() Then
            afterPrintConfigs.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.EpocaApoio,
                                                                        New Object() {session.AnoLectivo.Inteiro}))
        Else
            If Vars.SingularCases.EscolaUsaSemestres(session.AnoLectivo.Inteiro) Then
                afterPrintConfigs.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Momentos, New Object() {}))
            Else
                afterPrintConfigs.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Periodo, New Object() {}))
            End If
        End If
        PrePrint.Open(AddressOf GeraRelatorio, afterPrintConfigs.ToArray)
    End Sub

    Private Sub GeraRelatorio(data As PrePrintDTO)
        Dim IDEpoca As Integer
        Dim periodo As String = ""
        Dim dataInicio As Date?
        Dim dataFim As Date?
        Dim session = SessionHelper.GetFromSession()
        Dim anoLetivo As Integer = session.AnoLectivo.Inteiro
        ' Precedence for dates and label is chosen epoch, then chosen moment, then the session's
        ' current term; without an epoch the id falls back to the active epoch.
        If data.EpocaApoio IsNot Nothing Then
            IDEpoca = data.EpocaApoio.IdEpoca
            dataInicio = data.EpocaApoio.DataInicio
            dataFim = data.EpocaApoio.DataTermo
            periodo = data.EpocaApoio.Periodo
        Else
            IDEpoca = _sApoios.DaIDEpocaAtiva()
            If data.Momento IsNot Nothing Then
                dataInicio = data.Momento.Inicio
                dataFim = data.Momento.Fim
                periodo = data.Momento.Designacao
            Else
                ' Example: Periodo 2 gives label "2" and the global second-term start and end; any
                ' value other than 1, 2 or 3 leaves both dates Nothing, which the check below
                ' catches.
                periodo = CStr(session.AnoLectivo.Periodo)
                Select Case periodo
                    Case "1"
                        dataInicio = session.AnoLectivo.Inicio1PGlobal
                        dataFim = session.AnoLectivo.Fim1PGlobal
                    Case "2"
                        dataInicio = session.AnoLectivo.Inicio2PGlobal
                        dataFim = session.AnoLectivo.Fim2PGlobal
                    Case "3"
                        dataInicio = session.AnoLectivo.Inicio3PGlobal
                        dataFim = session.AnoLectivo.Fim3PGlobal
                End Select
            End If
        End If
        Me.Cursor = Cursors.WaitCursor
        Dim Relatorios As New List(Of DtoApoiosImpressoes)
        If data.TodosAlunos Then
            If ReportingHelper.ListaRelatoriosApoio Is Nothing OrElse ReportingHelper.ListaRelatoriosApoio.Count = 0 Then
                Me.Cursor = Cursors.Default
                MyMsg.W("Não existem Alunos")
                Exit Sub
            End If
            ' Uses the helper's list object directly rather than building a new one.
            Relatorios = ReportingHelper.ListaRelatoriosApoio
        Else 'Soh um aluno
            If ReportingHelper.AlunosSeleccionadoRelatoriosApoio Is Nothing Then
                Me.Cursor = Cursors.Default
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                Exit Sub
            End If
            Relatorios = New List(Of DtoApoiosImpressoes)
            Relatorios.Add(ReportingHelper.AlunosSeleccionadoRelatoriosApoio)

        End If
        ' Both dates are unwrapped with .Value, so the report stops here when no branch above
        ' set them.
        If Not dataInicio.HasValue OrElse Not dataFim.HasValue Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não foi possível determinar as datas do período")
            Exit Sub
        End If
        Imprime(Relatorios, data.ComAnexos, IDEpoca, periodo, anoLetivo, dataInicio.Value, dataFim.Value, data.IncluirDificuldadeRegistadaNasDificuldades)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Imprime(dto As List(Of DtoApoiosImpressoes), imprimeRelatorios As Boolean, idEpoca As Integer, periodo As String, anoLetivo As Integer, dataInicio As Date, dataFim As Date, incluirDificuldadeRegistadaNasDificuldades As Boolean)
        Dim serviceTurma As New TurmaServiceNovoLayout()
        Dim serviceTurmas As New TurmaService
        For Each d As DtoApoiosImpressoes In dto
            ' Records without support reports, or whose query returns no rows, produce no page.
            If _sApoios.TemRelatoriosApoio(d.pk_FichaApoio) Then
                Dim ficha = New InovarDal.DALENSINOBASICO.FichaApoio(d.pk_FichaApoio)
                Dim service As New ImpressoesServiceNovoLayout
                Dim IP = service.ImprimeEB121(d.pk_FichaApoio, idEpoca, d.idAluno, ficha.Fk_Disciplina, ficha.Fk_ProfessorApoio, d.grupo, dataInicio, dataFim)
                If IP.Rows.Count <> 0 Then
                    serviceTurma.DaNivelEnsinoTurma(d.id_Turma)

                    ' Stays "Standard" unless attachments were requested; then each attachment
                    ' becomes a " - name" line joined by newlines, e.g. a.pdf and b.pdf give " -
                    ' a.pdf" and " - b.pdf" on two lines, and no attachments give an empty string.
                    Dim anexosToString = "Standard"
                    If imprimeRelatorios Then
                        Dim anexos = New InovarServices.FichaApoio(d.pk_FichaApoio).GetAnexos()
                        Dim anexosNome As List(Of String) = anexos.Select(Function(x) " - " & x.NomeFicheiro).ToList()
                        anexosToString = String.Join(Environment.NewLine, anexosNome)
                    End If
                    Using rpt As New Relatorios.Alunos.EB121.Relatorio
                        Dim lst = IP.ToTypedList(Of Relatorios.Alunos.EB121.Formula)()

                        ' Every row gets the same pupil, class and period context; TituloDocente
                        ' is looked up again for each row from the class's year.
                        For Each item In lst
                            item.AnoLetivo = InovarServices.Culture.GetSchoolYear(anoLetivo)
                            item.Ano = d.ano
                            item.Turma = d.turma
                            item.NomeDisciplina = d.nomeDisciplina
                            item.Periodo = periodo
                            item.TituloDocente = UtilService.GetDirectorDesignation(serviceTurmas.GetFKAnoDaTurma(d.id_Turma))
                            item.Anexos = anexosToString
                            item.IncluirObservacaoDificuldade = incluirDificuldadeRegistadaNasDificuldades
                        Next

                        ' The page is added before the Using block disposes the report.
                        rpt.SetToReport(lst, d.nomeAluno)
                        AddPage(rpt, DownloadContentType.PDF, False)
                    End Using
                    IP.Dispose()
                End If
            End If
        Next
        ' Called once after the loop, so all pupils end up in one publish, even when no pupil
        ' produced a page.
        _pdf = PublishWithFileName(_send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio, False)
        Me.Cursor = Cursors.Default
    End Sub

End Class
