' Shows the teachers with students in support for the session's school year and lets the user tick
' some or all of them, then publishes a print request with the ticked teacher ids. PopulateForm
' must run first to fill the grid, and each row's Tag carries the id that printing reads back.
Imports InovarMais.Core.Web
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common.Resources
Imports InovarMais.Core

Public Class JImprimeApoioPorDocente
    Inherits FormBase
    Dim sApoios As New InovarServices.EnsinoBasico.ApoiosService()

    Public Sub PopulateForm()
        LoadDataToGridTurmas()
    End Sub
    Private Sub LoadDataToGridTurmas()
        ' Rows are ordered by the displayed value, and the key is kept in the row Tag rather than
        ' a visible cell.
        For Each kvp In sApoios.GetDocentesComAlunosEmApoio(SessionHelper.GetFromSession.AnoLectivo.Inteiro).OrderBy(Function(x) x.Value)
            Me.dgvDocentesComApoios.Rows.Add(kvp.Value)
            Me.dgvDocentesComApoios.LastRow.Tag = kvp.Key
        Next
        Me.dgvDocentesComApoios.Update()
    End Sub

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        Dim lstIdDocentes As New List(Of Integer)
        For Each oRow As DataGridViewRow In dgvDocentesComApoios.Rows
            ' Only rows whose checkbox cell is True contribute their Tag id.
            If oRow.Cells(dgtchkImprimeDocente.Name).Value = True Then
                Dim idDocente As Integer = oRow.Tag
                lstIdDocentes.Add(idDocente)
            End If
        Next

        ' The id list is built before the form is closed and disposed, so the published message
        ' does not depend on the grid.
        Me.Close()
        Me.Dispose()
        Bus.Publish(New Msg.ImprimeRelatorioApoiosPorDocente(Me.SessionId, lstIdDocentes))
    End Sub

    Private Sub chkBoxSelecionarTodos_Click(sender As Object, e As EventArgs) Handles chkBoxSelecionarTodos.Click
        chkBoxSelecionarTodos.Update()
        For Each oRow As DataGridViewRow In dgvDocentesComApoios.Rows
            ' Every row takes the select-all box's state, so unticking it clears all rows.
            oRow.Cells(dgtchkImprimeDocente.Name).Value = chkBoxSelecionarTodos.Checked
        Next
    End Sub

    Private Sub JImprimeApoioPorDocente_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub
End Class
