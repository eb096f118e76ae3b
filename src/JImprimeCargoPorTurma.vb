' Shows classes in a grid with one checkbox each, taking them from the regular list and, when the
' professional subsystem is active, from the professional list too. IDs passed in as
' pre-selections come up already ticked. PopulateForm must be called first: it stores those
' pre-selections, fills the grid and then keeps the callback. The print button rebuilds the ticked
' class IDs from each row's Tag, grouped by AppItem, closes the form and passes the result to that
' callback.
Option Strict Off

Imports InovarMais.Core.Web
Imports InovarServices.EnsinoBasico
Imports Gizmox.WebGUI.Forms
Imports InovarExtensions
Imports InovarMais.Core.Shared
Imports InovarServices

Public Class JImprimeCargoPorTurma
    Inherits InovarMais.Core.Web.FormBase
    ''' <summary>
    ''' Callback that receives the ticked class IDs grouped by AppItem; it may be Nothing, in which
    ''' case printing only closes the form.
    ''' </summary>
    Private _enviaTurmasEscolhidas As Action(Of Dictionary(Of AppItem, List(Of Integer)))
    Private _turmasPreSeleccionadasAlunos As List(Of Integer)
    Private _turmasPreSeleccionadasProfissional As List(Of Integer)

    Sub New()
        MyBase.New()

        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub PopulateForm(ByVal onEscolheuTurmas As Action(Of Dictionary(Of AppItem, List(Of Integer))), Optional ByVal turmasPreSeleccionadasAlunos As IEnumerable(Of Integer) = Nothing, Optional ByVal turmasPreSeleccionadasProfissional As IEnumerable(Of Integer) = Nothing)
        If Not IsNothing(turmasPreSeleccionadasAlunos) Then
            ' Only positive IDs are kept, so zero or negative values are never matched and never
            ' tick a row.
            _turmasPreSeleccionadasAlunos = turmasPreSeleccionadasAlunos.Where(Function(x) x > 0).ToList()
        Else
            _turmasPreSeleccionadasAlunos = New List(Of Integer)
        End If

        If Not IsNothing(turmasPreSeleccionadasProfissional) Then
            _turmasPreSeleccionadasProfissional = turmasPreSeleccionadasProfissional.Where(Function(x) x > 0).ToList()
        Else
            _turmasPreSeleccionadasProfissional = New List(Of Integer)
        End If
        ' The grid load reads both pre-selection lists, so they have to be assigned before this
        ' call.
        LoadDataToGridTurmas()

        _enviaTurmasEscolhidas = onEscolheuTurmas
    End Sub

    Private Sub LoadDataToGridTurmas()
        Dim turmasServiceAlunos = New TurmaService
        Dim session = SessionHelper.GetFromSession()
        Dim app = ApplicationHelper.GetFromApplication()

        Dim dadosTurmas = turmasServiceAlunos.DaListaTurmas(app.Escola.ID, session.AnoLectivo.Inteiro)

        If InovarServices.SubSistema.TemProfissional(False) Then
            dadosTurmas.AddRange(InovarServices.GLOBAL_.Profissional.ProfisionalService.DevolveTurmasProfissional(app.Escola.ID, session.AnoLectivoProfissional.AnoLectivoInteiro, False, app.Config_profissional.AnoCurricular123))
        End If

        For Each t In dadosTurmas
            ' AppItem_ 1 marks a professional class, so for example class 12 with AppItem_ 1 is
            ' ticked only if 12 is in the professional list, even when it is also in the regular
            ' list.
            Dim check = If(t.AppItem_ = 1, _turmasPreSeleccionadasProfissional.Contains(t.PK_Turma), _turmasPreSeleccionadasAlunos.Contains(t.PK_Turma))
            dgvTurmasComApoios.Rows.Add(t.NomeTurmaComNomeAnoEscolar, check)
            ' The row keeps its class object so that printing can recover the ID and AppItem
            ' without matching on the displayed name.
            dgvTurmasComApoios.LastRow().Tag = t
        Next
        dgvTurmasComApoios.Update()
    End Sub


    Private Sub btImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btImprimir.Click
        Dim _turmas = New Dictionary(Of AppItem, List(Of Integer))

        For Each r As DataGridViewRow In dgvTurmasComApoios.Rows

            Dim _imprime = r.Cells(dgtchkImprimeTurma.Name).Value
            ' The cell value is an Object, and with Option Strict Off it is converted to Boolean
            ' at run time, so an unset cell counts as unticked.
            If _imprime Then
                Dim t = TryCast(r.Tag, InovarServices.DALDTOs.DTOTurmas)
                If Not IsNothing(t) Then
                    ' Each AppItem gets its own list the first time it appears; if nothing is
                    ' ticked, the callback receives an empty dictionary.
                    If Not _turmas.ContainsKey(t.AppItem_) Then
                        _turmas(t.AppItem_) = New List(Of Integer)
                    End If
                    _turmas(t.AppItem_).Add(t.PK_Turma)
                End If
            End If
        Next

        Me.Close()
        Me.Dispose()
        If Not IsNothing(_enviaTurmasEscolhidas) Then
            _enviaTurmasEscolhidas.Invoke(_turmas)
        End If
    End Sub

    Private Sub chkBoxSelecionarTodos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBoxSelecionarTodos.Click
        chkBoxSelecionarTodos.Update()

        For Each r As DataGridViewRow In dgvTurmasComApoios.Rows
            ' Every row is set to the header checkbox's current state, which overwrites any boxes
            ' ticked one by one.
            r.Cells(dgtchkImprimeTurma.Name).Value = chkBoxSelecionarTodos.Checked
        Next
    End Sub

    Private Sub JImprimeApoioPorTurma_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub
End Class
