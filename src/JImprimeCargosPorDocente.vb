' Lists the teachers returned by the service for the session's school year in a checkbox grid,
' sorted by name, and passes the ids of the ticked rows to a callback supplied by the caller.
' PopulateForm must run first, because it stores both the pre-selected ids used while filling the
' grid and the callback that the print button invokes. Each row shows only a name and a checkbox,
' so the teacher id is kept in the row's Tag.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarServices
Imports InovarMais.Core.Extensions

Public Class JImprimeCargosPorDocente
    Inherits FormBase

    Private _enviaDocentesEscolhidos As Action(Of List(Of Integer))
    Private _docentesPreSeleccionados As List(Of Integer)

    Public Sub PopulateForm(onEscolheuDocentes As Action(Of List(Of Integer)), _
                            Optional docentesPreSeleccionados As IEnumerable(Of Integer) = Nothing)

        If Not IsNothing(docentesPreSeleccionados) Then
            ' Ids of zero or below are dropped, matching the Key > 0 filter used when loading the
            ' grid.
            _docentesPreSeleccionados = docentesPreSeleccionados.Where(Function(x) x > 0).ToList()
        Else
            _docentesPreSeleccionados = New List(Of Integer)
        End If

        ' The pre-selection must already be set here, since each row's checkbox comes from
        ' Contains on it.
        LoadDataToGridTurmas()
        _enviaDocentesEscolhidos = onEscolheuDocentes
    End Sub

    Private Sub LoadDataToGridTurmas()
        For Each docente As KeyValuePair(Of Integer, String) In AtividadesNaoLetivasService.DaDocentesComActividadesCargos(SessionHelper.GetFromSession().AnoLectivo.Inteiro) _
                                                                                                .Where(Function(x) x.Key > 0) _
                                                                                                .OrderBy(Function(x) x.Value)


            dgvDocentesComApoios.Rows.Add({docente.Value, _docentesPreSeleccionados.Contains(docente.Key)})
            ' The print handler reads the id back from here.
            dgvDocentesComApoios.LastRow.Tag = docente.Key

        Next
        dgvDocentesComApoios.Update()
    End Sub

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        Dim docentesImprimir As New List(Of Integer)
        For Each row As DataGridViewRow In dgvDocentesComApoios.Rows
            If CBool(row.Cells(dgtchkImprimeDocente.Name).Value) Then
                Dim docenteId As Integer = CType(row.Tag, Integer)
                docentesImprimir.Add(docenteId)
            End If
        Next

        ' The form is closed and disposed before the callback runs, so the callback only receives
        ' the finished id list.
        Close()
        Dispose()

        If Not IsNothing(_enviaDocentesEscolhidos) Then
            _enviaDocentesEscolhidos.Invoke(docentesImprimir)
        End If


    End Sub
    Private Sub chkBoxSelecionarTodos_Click(sender As Object, e As EventArgs) Handles chkBoxSelecionarTodos.Click
        chkBoxSelecionarTodos.Update()
        For Each row As DataGridViewRow In dgvDocentesComApoios.Rows
            ' Every row takes the master checkbox state, overwriting any individual ticks.
            row.Cells(dgtchkImprimeDocente.Name).Value = chkBoxSelecionarTodos.Checked
        Next
    End Sub

    Private Sub JImprimeApoioPorDocente_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dispose()
    End Sub
End Class
