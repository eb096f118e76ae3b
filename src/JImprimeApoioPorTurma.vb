' Lists the classes that have students in support for the session's school year, lets the user
' tick some or all of them, and on print passes the ticked class ids to the caller's
' OnEscolheuTurmas callback. PopulateForm must run first to fill the grid.
Imports InovarMais.Core.Web
Imports InovarServices.EnsinoBasico
Imports Gizmox.WebGUI.Forms

Public Class JImprimeApoioPorTurma
    Inherits FormBase

    ''' <summary>
    ''' Set by the caller before printing; if it is left as Nothing, the selection is discarded.
    ''' </summary>
    Public OnEscolheuTurmas As Action(Of List(Of Integer))
    Dim sApoios As New ApoiosService()

    Public Sub PopulateForm()
        LoadDataToGridTurmas()
    End Sub

    Private Sub LoadDataToGridTurmas()
        Dim dicTurmas = Me.sApoios.GetTurmasComAlunosEmApoio(SessionHelper.GetFromSession.AnoLectivo.Inteiro)
        ' Rows are ordered by display text, and each row's Tag keeps the dictionary key so
        ' btImprimir_Click can read the id back.
        For Each turma In dicTurmas.OrderBy(Function(x) x.Value)
            dgvTurmasComApoios.Rows.Add(turma.Value)
            dgvTurmasComApoios.LastRow.Tag = turma.Key
        Next

        dgvTurmasComApoios.Update()
    End Sub

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        Dim lstTurmas As New List(Of Integer)
        For Each row As DataGridViewRow In Me.dgvTurmasComApoios.Rows
            If CBool(row.Cells(Me.dgtchkImprimeTurma.Name).Value) Then
                Dim idTurma = CType(row.Tag, Integer)
                lstTurmas.Add(idTurma)
            End If
        Next

        ' The id list is fully built before the form closes, so the callback still receives it.
        MyBase.Close()
        MyBase.Dispose()

        If OnEscolheuTurmas IsNot Nothing Then
            OnEscolheuTurmas.Invoke(lstTurmas)
        End If
    End Sub

    Private Sub chkBoxSelecionarTodos_Click(sender As Object, e As EventArgs) Handles chkBoxSelecionarTodos.Click

        Me.chkBoxSelecionarTodos.Update()

        For Each row As Gizmox.WebGUI.Forms.DataGridViewRow In Me.dgvTurmasComApoios.Rows
            ' Overwrites every row's tick with the select-all state, discarding individual
            ' choices.
            row.Cells(Me.dgtchkImprimeTurma.Name).Value = Me.chkBoxSelecionarTodos.Checked

        Next

    End Sub

    Private Sub JImprimeApoioPorTurma_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        MyBase.Dispose()

    End Sub
End Class
