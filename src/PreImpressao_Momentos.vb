' A pre-print options control that lets the user pick an evaluation period before a report is
' generated. On load it reads the report session and offers one of three period lists: all periods
' of the school year, the periods configured for a single class, or the periods of the
' organization shared by several classes. It fills the combo box and preselects an active,
' non-intercalary period where one is found. The flags set by OpcionalMethod only matter if they
' are set before the Load handler runs. BadDataOn checks that a period is selected, and Print
' copies the chosen period into the options DTO.
Imports EnsinoBasico.Classes
Imports Gizmox.WebGUI.Forms
Imports InovarDal
Imports InovarDal.DataAcessFactorys
Imports InovarDal.DataStructRegular
Imports InovarDal.IdentOrmModel
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.PeriodosConfiguraveis
Imports InovarServices.Semestres

Public Class PreImpressao_Momentos : Inherits UserControlBase : Implements ImPrePrintable

    ''' <summary>
    ''' Holds every period placed in the combo so that Print can map the selected Id back to its
    ''' object. It is cleared on each load.
    ''' </summary>
    Dim lMomentos As New List(Of OrganizacaoPeriodo)

    Sub New()
        InitializeComponent()
        If Not DesignMode Then
            gb.SetFormatText(Resources.Lang.Periodo)
        End If
    End Sub

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Dim erros As New List(Of String)
        If cmbPeriodo.SelectedValue Is Nothing Then
            erros.Add("Tem que selecionar um " & EnsinoBasico.Resources.Lang.Periodo.ToLower & ".")
        End If
        Return erros
    End Function
    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Matches the selected Id against the periods cached by AddMomentosToDT, and then takes
        ' the classic period from that match.
        opcoes.Momento = lMomentos.FirstOrDefault(Function(x) x.Id = CInt(cmbPeriodo.SelectedValue))
        opcoes.Periodo = opcoes.Momento.PeriodoClassico
    End Sub
    Private Sub PreImpressao_Periodo_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim _sobj As SessionHelper = SessionHelper.GetFromSession()
        Dim _sRel As SessionHelperReport = _sobj.Report

        ' Key 0 is dropped before counting, so {0, 12} becomes {12} and takes the single-class
        ' branch.
        If _sRel.Turmas.ContainsKey(0) Then
            _sRel.Turmas.Remove(0)
        End If

        Dim _dict As New Dictionary(Of Integer, String)
        If (_sRel.Turmas.Any) Then
            _dict = _sRel.Turmas
        Else
            ' With no class list, the session's current class is used on its own. The string value
            ' is never read.
            _dict(_sRel.FK_Turma) = ""
        End If

        lMomentos.Clear()

        Dim dt As New DataTable
        dt.SetStructure
        Dim selID As Integer = 0

        If _allMomentos Then
            'carrega tds os momentos disponiveis.
            Dim laos = PeriodosLetivosConfiguraveisService.GetDisponiveisByAnoLetivo(_sobj.AnoLectivo.Inteiro, False)
            Dim l2 = laos.SelectMany(Function(x) x.Periodos).ToList()
            AddMomentosToDT(dt, l2)
            ' Preselects the first period that is active and not intercalary.
            Dim p2 = l2.Find(Function(x) x.Intercalar = False AndAlso x.Ativo)
            If p2 IsNot Nothing Then
                selID = p2.Id
            End If

        ElseIf _dict.Count = 1 Then
            Dim _FK_turma As Integer = _sRel.FK_Turma


            Dim _cfgAvSem As ConfigTurmaAvaliacaoSemestres =
                DadosExtraTurmaFactory.GetService(_app).Get(Of ConfigTurmaAvaliacaoSemestres)(_FK_turma)

            If _cfgAvSem IsNot Nothing AndAlso _cfgAvSem.Periodos IsNot Nothing Then
                ' In single-class mode the periods are sorted by start date before they are shown.
                AddMomentosToDT(dt, _cfgAvSem.Periodos.OrderBy(Function(x) x.Inicio).ToList)
                selID = OrganizacaoFactory.GetIdPeriodoAtivo(_cfgAvSem.IdOrganizacao)
            End If

        Else
            Dim _fKs As List(Of Integer) = MomentosAvaliacaoHelper.GetIdsOrganizacoesDistintas(_dict.Keys.ToList, _app)

            ' Classes from more than one organization cannot share a period list, so the user is
            ' warned and the combo stays unfilled.
            If _fKs.Count > 1 Then
                MyMsg.W("Existem turmas selecionadas com organizações letivas diferentes." & vbCrLf & "Para poder gerar o relatório em massa, deverão ser selecionadas turmas com a mesma organização.")
                Exit Sub
            ElseIf _fKs.Any Then
                Dim _org = PeriodosLetivosConfiguraveisService.GetById(_fKs.First, False)
                Dim _ativo = _org.Periodos.Find(Function(x) x.Intercalar = False AndAlso x.Ativo)
                If _ativo IsNot Nothing Then
                    selID = _ativo.Id
                End If
                AddMomentosToDT(dt, _org.Periodos)
            Else
                Exit Sub
            End If

        End If

        cmbPeriodo.SetDataSource(dt, "Key", "Value")
        ' Comparing with Nothing means comparing with 0, so a period Id of 0 is never preselected.
        If selID <> Nothing Then
            cmbPeriodo.SelectedValue = selID
        End If

    End Sub
    Private Sub AddMomentosToDT(ByRef dt As DataTable, momentos As List(Of OrganizacaoPeriodo))
        ' Intercalary periods are left out of both the table and lMomentos, which keeps the two in
        ' step.
        For Each v In momentos.FindAll(Function(x) x.Intercalar = False)
            dt.Rows.Add(v.Id, v.Designacao)
            lMomentos.Add(v)
        Next
    End Sub
    Dim _allMomentos As Boolean = False
    Dim _app As AppItem = AppItem.Regular
    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
        If param.HasItems Then
            ' A Boolean in slot 0 switches on all-periods mode, and an AppItem in slot 1 chooses
            ' the app for the service lookups. Values of any other type are ignored.
            If param(0).GetType Is GetType(Boolean) Then _allMomentos = CBool(param(0))
            If param.Length > 1 AndAlso param(1).GetType Is GetType(AppItem) Then _app = CInt(param(1))
        End If
    End Sub
End Class
