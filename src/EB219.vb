' Builds and publishes the corrective or recovery measures report, one PDF page per student, for a
' single student or for a whole class. Print checks that the user may use it and opens the option
' dialog, whose PodeImprimir callback is ImprimeMapa. ImprimeMapa copies the session, school
' settings and chosen options into fields, validates them, then starts an async task: GeraMapa
' runs first, and MostraResultados runs after it. GeraMapa fetches each student's data and hands
' it to GeraRelatorio, which adds a page. MostraResultados then publishes all pages as one PDF or
' shows the captured error. The fields are the only channel between these steps, so they must be
' filled before the task starts.
Imports Relatorios.Alunos
Imports Relatorios.Alunos.BaseEB219_P117
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Shared

Public Class EB219
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed to PublishWithFileName; stays True for a plain button click and is changed only
    ''' through Print(send).
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Result of the last successful publish, exposed through PDF; it stays Nothing until
    ''' MostraResultados publishes without an error.
    ''' </summary>
    Private _pdf As Byte()
    Private sImpressoes As New InovarProfissionalDAL.DAL.ImpressoesServiceNew
    Private sCurso As New InovarProfissionalDAL.DAL.CursoService
    Private sTurma As New InovarServices.EnsinoBasico.TurmaService
    Private sTurmaA As New InovarServices.EnsinoBasico.TurmaService
    Private sImpressoesA As New InovarServices.EnsinoBasico.ImpressoesService

    Private _LIDturma As New List(Of Integer)
    Private _IDAluno As Integer = 0
    Private _IDTurma As Integer = 0
    Private _IDMatricula As Integer = 0

    Private _NomeAluno As String = ""
    Private _NomeTurma As String = ""

    Private _ListPDF As New List(Of IO.Stream)
    Private _IDDaEscola As Integer = 0
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private _EscolaNomeCargoOrgaoGestao As String = ""


    Private _OrdenarPorDisciplina As Boolean = False
    Private _OrdenarPorDataMedida As Boolean = False
    Private _TodosAlunos As Boolean = False
    Private _TodosAnosCurso As Boolean = False
    Private _MostraFaltasFJRecuperar As Boolean = False
    Private _MostraFaltasFIRecuperar As Boolean = False
    Private _ListaDisciplinasCurso As New List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasCurso)
    Private _ListaDisciplinasTurma As New List(Of InovarServices.DALDTOs.DTODisciplinasTurma)
    Private _OrdemANQ As Boolean = True
    Private _ComAssinaturasAlunoEEDC As Boolean = False
    Private _ComDescricaoMedida As Boolean = False
    Private _AssinaturaOrgaoGest As Boolean = False
    Private _EntreDatas As Boolean = False
    Private _DataInicio As Date = Nothing
    Private _DataFim As Date = Nothing
    Private _ComAssinaturasAlunoDocente As Boolean = False
    Private _ApenasDisciplinaSelec As Boolean = False
    ''' <summary>
    ''' Zero means no subject filter; it is set from the session only when the dialog asks for the
    ''' selected subject alone.
    ''' </summary>
    Private _IDMatrizCurricularSelec As Integer = 0
    Private _Nif As String
    Private sT As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout

    ''' <summary>
    ''' Carries exception text from the background GeraMapa to MostraResultados; an empty or blank
    ''' value means the run succeeded.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    ''' <summary>
    ''' The click action goes to the parameterless Print, so a button click publishes with whatever
    ''' _send already holds.
    ''' </summary>
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB219")
        ButtonToolTip = "Medidas de recuperação ou corretivas"
        SetActionToPrintClick(Sub() Print())
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Lets an outside caller choose the send flag, then runs the same permission check and dialog
    ''' as a click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.CursosEducacaoFormacao}
        End Get
    End Property

    ''' <summary>
    ''' Maps every ReportDataNeeded value to False; the report takes its student, class and subject
    ''' from the session instead.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                dict.Item(item) = False
            Next item

            Return dict
        End Get
    End Property

    ''' <summary>
    ''' Clears any earlier subject selection, so a previous run's filter cannot carry over into this
    ''' one.
    ''' </summary>
    Private Sub Print()
        Dim sh = SessionHelper.GetFromSession
        _IDTurma = sh.Report.FK_Turma
        _IDMatrizCurricularSelec = 0

        ' A non-administrator passes only if VerificaProfDTTurma confirms them as class director
        ' of the session's class; otherwise a warning is shown and no dialog opens.
        If Not sh.User.E_Administrador() AndAlso New InovarServices.EnsinoBasico.ProfessorServiceNovoLayout().VerificaProfDTTurma(sh.User.IDProfessor, _IDTurma) = False Then
            MyMsg.W("Apenas disponivel para diretores de turma", "Impressões")
            Return
        End If

        Dim frm = New JEscolherDadosP117()
        frm.PopulateForm(False, False)
        ' The dialog calls ImprimeMapa with the user's choices; nothing is generated if the dialog
        ' closes without calling it.
        frm.PodeImprimir = AddressOf ImprimeMapa
        frm.ShowDialog()
    End Sub

    Private Sub ImprimeMapa(OrdenarPorDisciplina As Boolean, OrdenarPorDataMedida As Boolean, IncluirFaltasFJRecuperar As Boolean, IncluirFaltasFIRecuperar As Boolean, TodosAnosCurso As Boolean, TodosAlunos As Boolean, ComAssinaturasAlunoEEDC As Boolean, ComDescricaoMedida As Boolean, ComAssinaturaOrgaoGest As Boolean _
                            , EntreDatas As Boolean, DataInicio As Date, DataFim As Date, ComAssinaturasAlunoDocente As Boolean, ApenasDisciplinaSelec As Boolean)
        ' Copies every value the background work needs into fields, so GeraMapa and GeraRelatorio
        ' read fields rather than the session or application objects.
        Dim sh As SessionHelper = SessionHelper.GetFromSession
        Dim ah As ApplicationHelper = ApplicationHelper.GetFromApplication
        _IDMatricula = sh.Report.FK_Matricula
        _NomeAluno = sh.Report.NomeAluno
        _IDTurma = sh.Report.FK_Turma
        _IDAluno = sh.Report.FK_Aluno
        _MostraFaltasFJRecuperar = IncluirFaltasFJRecuperar
        _MostraFaltasFIRecuperar = IncluirFaltasFIRecuperar
        _TodosAlunos = TodosAlunos
        _TodosAnosCurso = TodosAnosCurso

        _IDDaEscola = ah.Escola.ID
        _LogotiposRelatoriosDataTable = ah.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = ah.Escola_Profissional.NomeImpressao
        _LicenciadoNosRelatorios = ah.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = ah.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = ah.Config_profissional.MostraLicencaNosRelatorios
        _EscolaNomeCargoOrgaoGestao = ah.Escola.NomeOrgaoGestao
        _OrdemANQ = ah.Config_profissional.ConfigOrdemNAturalModulos

        _OrdenarPorDisciplina = OrdenarPorDisciplina
        _OrdenarPorDataMedida = OrdenarPorDataMedida

        _ListaDisciplinasCurso = New List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasCurso)
        _ComAssinaturasAlunoEEDC = ComAssinaturasAlunoEEDC
        _ComAssinaturasAlunoDocente = ComAssinaturasAlunoDocente
        _ComDescricaoMedida = ComDescricaoMedida
        _AssinaturaOrgaoGest = ComAssinaturaOrgaoGest
        _EntreDatas = EntreDatas
        _DataInicio = DataInicio
        _DataFim = DataFim
        _ApenasDisciplinaSelec = ApenasDisciplinaSelec
        ' Example: with ApenasDisciplinaSelec True and a session subject of 0, the field becomes 0
        ' and the check below rejects the run.
        _IDMatrizCurricularSelec = If(ApenasDisciplinaSelec, sh.Report.FK_MatrizCurricular_MenuEA, 0)
        _Nif = ah.Escola_Profissional.NIF


        ' Single-student mode needs an enrolment; all-students mode ignores it, because the loop
        ' in GeraMapa supplies each student's enrolment.
        If _IDMatricula = 0 And Not TodosAlunos Then
            MyMsg.W("Não indicou o(a) aluno(a)", "Impressões")
            Exit Sub
        End If

        If _ApenasDisciplinaSelec AndAlso _IDMatrizCurricularSelec = 0 Then
            MyMsg.W("Não indicou a disciplina", "Impressões")
            Exit Sub
        End If

        ' Resolves the class name before the task starts; GeraMapa, followed by MostraResultados,
        ' then run as the async pair.
        _NomeTurma = sTurma.DaNomeTurmaComAno(_IDTurma)
        StartAsyncTask(Sub() GeraMapa, Sub() MostraResultados, 300, "", Nothing)


    End Sub


    ''' <summary>
    ''' Any exception is kept as text instead of being rethrown, and Finally marks the task finished
    ''' on success and on failure alike.
    ''' </summary>
    Private Sub GeraMapa()
        _ErroBarraProgresso = ""
        Try
            ' The subject list is loaded only when a pending-absence option is on, keeping
            ' subjects whose weekly hours are not zero.
            If _MostraFaltasFJRecuperar OrElse _MostraFaltasFIRecuperar Then
                _ListaDisciplinasTurma = sTurmaA.DaListaDisciplinasTurma(_IDTurma, False).Where(Function(x) x.CargaHorariaSemanal <> 0).ToList
            End If

            ' _NomeAluno is overwritten for each student so that student's name heads their own
            ' page; after the loop it holds the last student's name.
            If _TodosAlunos Then
                For Each rowAluno In sTurmaA.DaListaAlunosTurma(_IDTurma)
                    _NomeAluno = rowAluno.NomeAluno
                    Dim DTMedidas As List(Of Formula.MedidaCorretiva) = Nothing
                    Dim DTFaltasFJRecuperar As List(Of Formula.FaltaJustificadaPorRepor) = Nothing
                    Dim DTFaltasFIRecuperar As List(Of Formula.FaltaInjustificadaPorRepor) = Nothing
                    ' Imprimir_EB219 returns a tuple of three lists: corrective measures,
                    ' justified absences to make up and unjustified absences to make up.
                    Dim x = sImpressoesA.Imprimir_EB219(rowAluno.FK_Aluno, _IDMatrizCurricularSelec, rowAluno.FK_Matricula, _IDTurma, _MostraFaltasFJRecuperar, _MostraFaltasFIRecuperar, _OrdenarPorDataMedida, _TodosAnosCurso, _EntreDatas, _DataInicio, _DataFim)
                    DTMedidas = x.Item1
                    DTFaltasFJRecuperar = x.Item2
                    DTFaltasFIRecuperar = x.Item3
                    GeraRelatorio(DTMedidas, DTFaltasFJRecuperar, DTFaltasFIRecuperar)
                Next
            Else
                Dim x = sImpressoesA.Imprimir_EB219(_IDAluno, _IDMatrizCurricularSelec, _IDMatricula, _IDTurma, _MostraFaltasFJRecuperar, _MostraFaltasFIRecuperar, _OrdenarPorDataMedida, _TodosAnosCurso, _EntreDatas, _DataInicio, _DataFim)
                Dim DTMedidas As List(Of Formula.MedidaCorretiva) = x.Item1
                Dim DTFaltasFJRecuperar As List(Of Formula.FaltaJustificadaPorRepor) = x.Item2
                Dim DTFaltasFIRecuperar As List(Of Formula.FaltaInjustificadaPorRepor) = x.Item3
                GeraRelatorio(DTMedidas, DTFaltasFJRecuperar, DTFaltasFIRecuperar)
            End If

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString()
        Finally
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Adds no page when all three lists are empty. Example: 0 measures, 0 justified and 2
    ''' unjustified absences still gives a page. The non-short-circuit And evaluates all three
    ''' lists, so a Nothing list throws here, and GeraMapa catches it.
    ''' </summary>
    Private Sub GeraRelatorio(DTMedidas As List(Of Formula.MedidaCorretiva), DTFaltasFJRecuperar As List(Of Formula.FaltaJustificadaPorRepor), DTFaltasFIRecuperar As List(Of Formula.FaltaInjustificadaPorRepor))
        If (Not DTMedidas.Any And Not DTFaltasFJRecuperar.Any And Not DTFaltasFIRecuperar.Any) Then
            Return
        End If

        ' Construtor and Formula carry the same header values; only Formula also carries the three
        ' data lists.
        Dim Construtor = New Construtor
        With Construtor
            .Aluno = _NomeAluno
            .CargoGestao = _EscolaNomeCargoOrgaoGestao
            .MostraLicenciamento = _MostraLicencaNosRelatorios
            .NomeEscola = _EscolaNomeEscolaImpressao
            .NomeMod = NomeReduzidoRelatorio
            .NomeTurma = _NomeTurma
        End With
        Dim Formula = New Formula
        With Formula
            .Aluno = _NomeAluno
            .CargoGestao = _EscolaNomeCargoOrgaoGestao
            .MostraLicenciamento = _MostraLicencaNosRelatorios
            .NomeEscola = _EscolaNomeEscolaImpressao
            .NomeMod = NomeReduzidoRelatorio
            .NomeTurma = _NomeTurma
            .MedidasCorretivas = DTMedidas
            .FaltasJustificadasPorRepor = DTFaltasFJRecuperar
            .FaltasInjustificadasPorRepor = DTFaltasFIRecuperar
        End With

        ' Queried for every page even though _IDTurma is the same for every student in a run.
        Dim TurmaFinancia As Boolean = sT.CheckTurmaFinanciadaPOPH(_IDTurma)

        Dim sIP = New InovarServices.EnsinoBasico.ImagensService

        ' Only this row's European Social Fund logo is passed on to the page.
        Dim rowLogotipo = sIP.DaLogotiposRelatorios(1)

        ' The page layout comes from DaTipoRelatorio; the flags choose which absence sections and
        ' which management signature appear. AddPage stores the page until MostraResultados
        ' publishes.
        Dim pdf = New BaseEB219_P117(Construtor, Formula, DaTipoRelatorio(), _MostraFaltasFJRecuperar, _AssinaturaOrgaoGest, _MostraFaltasFIRecuperar, TurmaFinancia, rowLogotipo.Logotipo_FundoSocialEuropeu)
        AddPage(pdf, DownloadContentType.Pdf, False)

    End Sub

    ''' <summary>
    ''' On error, shows the text and skips publishing, so _pdf keeps whatever an earlier run left in
    ''' it.
    ''' </summary>
    Private Sub MostraResultados()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        ' Publishes every page added during this run as one PDF under a fixed base file name; the
        ' wait cursor covers only this step.
        _pdf = PublishWithFileName(_send, DownloadContentType.Pdf, ".pdf", "MedidasRecuperacaoCorretivas", False)
        Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Chooses one of six layouts from three flags. Parent signatures (EEDC) win over teacher
    ''' signatures, and the description flag picks the column variant. Example: both signature flags
    ''' True and description False give Modelo5_TituloAssinaturasEEDC_SemColunaDescricaoMedida.
    ''' </summary>
    Private Function DaTipoRelatorio() As TipoRelatorio
        Dim TipoRelatorioEBeA As TipoRelatorio

        If _ComAssinaturasAlunoEEDC Then
            If _ComDescricaoMedida Then
                TipoRelatorioEBeA = TipoRelatorio.Modelo5_TituloAssinaturasEEDC_ComColunaDescricaoMedida
            Else
                TipoRelatorioEBeA = TipoRelatorio.Modelo5_TituloAssinaturasEEDC_SemColunaDescricaoMedida
            End If
        ElseIf _ComAssinaturasAlunoDocente Then
            If _ComDescricaoMedida Then
                TipoRelatorioEBeA = TipoRelatorio.Modelo5_TituloAssinaturasDocente_ComColunaDescricaoMedida
            Else
                TipoRelatorioEBeA = TipoRelatorio.Modelo5_TituloAssinaturasDocente_SemColunaDescricaoMedida
            End If
        Else
            If _ComDescricaoMedida Then
                TipoRelatorioEBeA = TipoRelatorio.Modelo5_TituloSemAssinaturas_ComDescricaoMedida
            Else
                TipoRelatorioEBeA = TipoRelatorio.Modelo5_TituloSemAssinaturas_SemDescricaoMedida
            End If
        End If

        Return TipoRelatorioEBeA
    End Function

End Class
