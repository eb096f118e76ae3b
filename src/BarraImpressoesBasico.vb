' Builds a bar of report buttons for a menu and decides which of them are shown. PopulateForm
' stores the menu code, modality, bar name and buttons, then fills FlowLayoutPanel1 according to
' the modality. In Regular mode, buttons are filtered by the teaching levels of the session's
' student and class, and a per-menu dictionary sets their visibility. In Profissional mode,
' buttons are hidden when the school's not-to-print list for the bar name names them. At runtime
' the control registers on the bus, and React re-applies the per-menu visibility to Regular bars
' only, reading the menu code back from Tag.
Imports InovarMais.Core.Bus
Imports InovarMais.Core.Web
Imports InovarMais.Core.Extensions.Collections
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms

 
Partial Public Class BarraImpressoesBasico
    Inherits UserControlBase
    Implements IHandle(Of Msg.ReportButtonsVisibilityStateChanged)

    Dim _AlreadyLoaded As Boolean
    Dim _modalidImpressas As ModalidadeDeEnsino
    Dim _nomeBarra As String
    Dim _botoes As IEnumerable(Of IAmReportButton)

    Private _niveisDaTurma As List(Of NivelEnsino)
    Private _niveisDoAluno As List(Of NivelEnsino)
    ''' <summary>
    ''' Filled only by the two-argument FillStudentLevelsCache overload, so it is set only once
    ''' PreencheRegular has run.
    ''' </summary>
    Private _niveisDoAlunoAnoLetivo As List(Of NivelEnsino)
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not IsInDesignMode Then
            _niveisDaTurma = New List(Of NivelEnsino)()
            _niveisDoAluno = New List(Of NivelEnsino)()
        End If
    End Sub

    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property AlreadyLoaded() As Boolean
        Get
            Return _AlreadyLoaded
        End Get
    End Property

    Public Overloads Sub PopulateForm(botoes As IEnumerable(Of IAmReportButton), cod_menu As Integer, Optional toshow As List(Of String) = Nothing, Optional TipoImpressao As ModalidadeDeEnsino = ModalidadeDeEnsino.Regular, Optional NomeBarra As String = "")

        ' React later reads Tag back as an Integer to fetch the visibility dictionary for this
        ' same menu.
        Me.Tag() = cod_menu
        _modalidImpressas = TipoImpressao
        _nomeBarra = NomeBarra
        _botoes = botoes

        ' A modality matching neither case leaves the panel untouched, but the bar is still marked
        ' as loaded.
        Select Case TipoImpressao
            Case ModalidadeDeEnsino.Regular
                PreencheRegular(botoes, cod_menu, toshow)
            Case ModalidadeDeEnsino.Profissional
                PreencheProfissional(botoes, cod_menu)
        End Select


        ' When the control is disposed, CleanMe also disposes and removes the buttons it placed.
        AddHandler Me.Disposed, AddressOf CleanMe

        _AlreadyLoaded = True
    End Sub

    Private Sub PreencheRegular(botoes As IEnumerable(Of IAmReportButton), cod_menu As Integer, Optional toshow As List(Of String) = Nothing)
        ' The dictionary is keyed by each control's ToString(). A button whose key is missing is
        ' treated as visible.
        Dim fields As Dictionary(Of String, Boolean) = (New BotaoImpressaoService).Get_ListOfButtons(cod_menu)

        ' Clears earlier buttons so that calling PopulateForm again replaces the buttons instead
        ' of adding to them.
        CleanMe()

        If toshow Is Nothing Then
            toshow = New List(Of String)
        End If

        ' The level caches must be filled before CanShowReport reads them in the loop below.
        PreencheNiveisAlunoETurma()

        For Each report In botoes.OrderBy(Function(x) x.NomeReduzidoRelatorio)

            ' A short name listed in toshow forces the button in, whatever its levels are.
            If CanShowReport(report) OrElse toshow.Contains(report.NomeReduzidoRelatorio) Then
                Dim ctrl As UserControl = TryCast(report, UserControl)

                If ctrl IsNot Nothing Then
                    ' For example, a key that is present with False adds the button to the panel
                    ' but hides it. A key that is absent makes it visible.
                    ctrl.Visible = If(fields.ContainsKey(ctrl.ToString()), fields(ctrl.ToString()), True)
                    ctrl.Tag = cod_menu
                End If

                FlowLayoutPanel1.Controls.Add(report)
            End If
        Next
    End Sub

    Private Sub PreencheProfissional(botoes As IEnumerable(Of IAmReportButton), cod_menu As Integer)

        ' Names of the buttons the current school chose not to print on this bar.
        Dim lstVisibilidadeBotoes = (New InovarProfissionalDAL.DAL.EscolaService()).DaListaRelatoriosNaoImprimir(ApplicationHelper.GetFromApplication().Escola.ID, _nomeBarra)
        
        CleanMe()

        For Each report In botoes.OrderBy(Function(x) x.NomeReduzidoRelatorio)

            Dim ctrl As UserControl = TryCast(report, UserControl)
            Dim reportProf As ButtonReport_Profissional = TryCast(report, ButtonReport_Profissional)
            If ctrl IsNot Nothing Then
                If reportProf IsNot Nothing Then
                    ' Professional buttons are matched on NomeOriginalBotao, and other buttons on
                    ' NomeReduzidoRelatorio. A button is visible only when nothing in the list
                    ' matches it. Reports that are not a UserControl are added without a
                    ' visibility change.
                    ctrl.Visible = IsNothing(lstVisibilidadeBotoes.FirstOrDefault(Function(x) x = reportProf.NomeOriginalBotao))
                    ctrl.Tag = cod_menu
                Else
                    ctrl.Visible = Not lstVisibilidadeBotoes.Any(Function(x) x = report.NomeReduzidoRelatorio)
                    ctrl.Tag = cod_menu
                End If
            End If

            FlowLayoutPanel1.Controls.Add(report)
        Next
    End Sub

    Private Sub PreencheNiveisAlunoETurma()
        Dim session = SessionHelper.GetFromSession()
        FillStudentLevelsCache(session.Report.FK_Aluno)
        FillStudentLevelsCache(session.Report.FK_Aluno, session.AnoLectivo.Inteiro)
        FillClassLevelsCache(session.Report.FK_Turma)
    End Sub

    ''' <summary>
    ''' Shows a report when it declares no levels or flags no needed data. Otherwise its levels must
    ''' overlap the cached levels for the data it needs. For example, a report needing Aluno and
    ''' AnoLectivo with level X is shown if the student's levels in the current year include X, or
    ''' else if the class's levels include X.
    ''' </summary>
    Private Function CanShowReport(report As IAmReportButton) As Boolean
        If Not report.NiveisEnsino.Any() Then
            Return True
        End If

        If Not report.NeededData.Values.Any(Function(x) x) Then
            Return True
        End If

        Dim neededData = report.NeededData

        ' Try with a default of False treats a data kind missing from NeededData as not needed.
        If neededData.Try(ReportDataNeeded.Turma, False) _
            OrElse neededData.Try(ReportDataNeeded.Turmas, False) _
            OrElse neededData.Try(ReportDataNeeded.TurmasAno, False) Then
            If report.NiveisEnsino.Intersect(_niveisDaTurma).Count() > 0 Then
                Return True
            End If
        End If

        If neededData.Try(ReportDataNeeded.Aluno, False) _
            OrElse neededData.Try(ReportDataNeeded.Alunos, False) Then
            If neededData.Try(ReportDataNeeded.AnoLectivo, False) Then
                If report.NiveisEnsino.Intersect(_niveisDoAlunoAnoLetivo).Count() > 0 Then
                    Return True
                End If
            ElseIf report.NiveisEnsino.Intersect(_niveisDoAluno).Count() > 0 Then
                Return True
            End If

            ' For student reports, the class levels are accepted as a fallback when the student's
            ' own levels don't match.
            If report.NiveisEnsino.Intersect(_niveisDaTurma).Count() > 0 Then
                Return True
            End If
        End If

        ' A report that has levels and needs neither class nor student data always ends here, so
        ' only toshow can bring it in.
        Return False
    End Function

    Private Sub FillClassLevelsCache(pkTurma As Integer)
        Dim niveisTurma = (New TurmaServiceNovoLayout()).VerificaAnoTurmaPelaTurma(pkTurma)

        ' The service returns a level-to-flag map, and only the levels flagged True are kept.
        _niveisDaTurma = niveisTurma.Where(Function(vp) vp.Value).Select(Function(vp) vp.Key).ToList()
    End Sub

    Private Sub FillStudentLevelsCache(pkAluno As Integer)
        Dim tmp = New TurmaServiceNovoLayout()
        Dim stdTurmas = (New MatriculaService()).ListarTurmasDoAluno(pkAluno)

        Dim pksTurma = tmp.VerificaAnoTurmaPelasTurmas(stdTurmas)

        ' The per-class maps are flattened, so a level may repeat. Intersect returns distinct
        ' values, so the repeats don't change the checks.
        _niveisDoAluno = pksTurma.SelectMany(Function(x) x.Value).Where(Function(vp) vp.Value).Select(Function(vp) vp.Key).ToList()
    End Sub

    Private Sub FillStudentLevelsCache(pkAluno As Integer, anoLectivo As Integer)
        Dim tmp = New TurmaServiceNovoLayout()
        Dim stdTurmas = (New MatriculaService()).ListarTurmasDoAlunoNoAnoLectivo(pkAluno, anoLectivo)

        Dim pksTurma = tmp.VerificaAnoTurmaPelasTurmas(stdTurmas)

        _niveisDoAlunoAnoLetivo = pksTurma.SelectMany(Function(x) x.Value).Where(Function(vp) vp.Value).Select(Function(vp) vp.Key).ToList()
    End Sub

    Private Sub btListagemReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btListagemReports.Click
        Select Case _modalidImpressas
            Case ModalidadeDeEnsino.Regular
                ' The listing is told whether the session user is an administrator.
                PrintHelper.ListagemRelatorios(Me.Controls, SessionHelper.GetFromSession().User.E_Administrador())
            Case ModalidadeDeEnsino.Profissional
                PrintHelperProfissional.ListagemRelatorios(_nomeBarra, Me.Controls, Nothing)
        End Select
    End Sub

    Public Sub CleanMe()
        ' Clear only detaches the buttons, so they are disposed first.
        UiExtensions.DisposeChildren(FlowLayoutPanel1)

        Me.FlowLayoutPanel1.Controls.Clear()
    End Sub

    Public ReadOnly Property Identity() As String Implements IHandle.Identity
        Get
            Return MyBase.SessionId
        End Get
    End Property

    Public Sub React(message As Msg.ReportButtonsVisibilityStateChanged) Implements IHandle(Of Msg.ReportButtonsVisibilityStateChanged).React
        ' Profissional visibility comes from the school's list, not from the per-menu dictionary
        ' this message refreshes.
        If _modalidImpressas = ModalidadeDeEnsino.Profissional Then
            Return
        End If
        Dim fields As Dictionary(Of String, Boolean) = (New BotaoImpressaoService).Get_ListOfButtons(CType(Me.Tag, Integer))
        RefreshMe(FlowLayoutPanel1, fields)
    End Sub

    Private Sub RefreshMe(container As Gizmox.WebGUI.Forms.Control, btns As Dictionary(Of String, Boolean))
        ' Walks the controls recursively so that nested report buttons are refreshed too.
        For Each fld As Gizmox.WebGUI.Forms.Control In container.Controls

            If fld.HasChildren Then
                RefreshMe(fld, btns)
            End If

            If TypeOf fld Is IAmReportButton Then
                fld.Visible = If(btns.ContainsKey(fld.ToString()), btns(fld.ToString()), True)
            End If
        Next
    End Sub

    Private Sub BarraImpressoesBasico_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not IsInDesignMode Then
            ' Registration is skipped in the designer, so design-time instances never receive bus
            ' messages.
            Bus.Register(Of Msg.ReportButtonsVisibilityStateChanged)(Me)
        End If
    End Sub
End Class
