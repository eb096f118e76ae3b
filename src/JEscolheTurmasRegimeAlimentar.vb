' Lets the user pick classes for a meal-regime report and hands the choice back to the caller.
' PopulateForm must be called first: it binds the year combo, then fills the class grid for the
' session's academic year and the chosen year. Changing the year reloads the grid. Either export
' button collects the checked class IDs, closes the form and passes the "all classes" flag, the
' IDs and PDF or Excel format to the SelecionouTurmas callback.
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports i9.Services.Reports
Imports InovarMais.Core
Imports InovarServices.RefeicoesEscolares

Public Class JEscolheTurmasRegimeAlimentar


    ''' <summary>
    ''' False while the year combo is being bound, so the change events raised by binding do not
    ''' reload the grid early.
    ''' </summary>
    Private fill As Boolean
    Private vm As ImpressaoRefeicoesVM
    Public Sub PopulateForm()
        FillCbxAnos()
        LoadDataToGridTurmas()
    End Sub
    Private Sub FillCbxAnos()
        Dim _Datasource As New DataTable
        fill = False
        _Datasource.Columns.Add("ID", GetType(Integer))
        _Datasource.Columns.Add("Valor", GetType(String))
        _Datasource.AcceptChanges()

        ' The returned table replaces the empty one built above. The combo stores its ID column as
        ' the value and shows Valor.
        _Datasource = ImpressaoRefeicoesVM.GetAnos(SessionHelper.GetFromSession().AnoLectivo.Inteiro)
        _Datasource.AcceptChanges()

        cbxAnos.DataSource = _Datasource.DefaultView
        cbxAnos.ValueMember = "ID"
        cbxAnos.DisplayMember = "Valor"
        fill = True
    End Sub
    Private Sub LoadDataToGridTurmas()
        Dim session = SessionHelper.GetFromSession()
        Dim appl = ApplicationHelper.GetFromApplication()
        dgvTurmasComApoios.Rows.Clear()
        ' Each class is added unchecked, and its Turma object is kept in the row's Tag so
        ' GetLTurmas can read its IDTurma later.
        For Each turma As RefeicoesService.Turma In ImpressaoRefeicoesVM.GetTurmas(SessionHelper.GetFromSession().AnoLectivo.Inteiro, cbxAnos.SelectedValue)
            dgvTurmasComApoios.Rows.Add(turma.Nome, False)
            dgvTurmasComApoios.LastRow.Tag = turma
        Next
        dgvTurmasComApoios.Update()
    End Sub
    ''' <summary>
    ''' Receives the selection once per export, and is skipped when unset.
    ''' </summary>
    Public SelecionouTurmas As Action(Of RetornoRegimeAlimentarParaImpressao)
    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        ' The IDs are read before Close and Dispose, while the grid rows still exist.
        Dim turmas As List(Of Integer) = GetLTurmas()
        Me.Close()
        Me.Dispose()
        If (SelecionouTurmas IsNot Nothing) Then
            SelecionouTurmas.Invoke(New RetornoRegimeAlimentarParaImpressao(ckbTodasAsTurmas.Checked, turmas, InovarMais.Core.Shared.DownloadContentType.Pdf))
        End If
    End Sub

    Private Function GetLTurmas() As List(Of Integer)
        Dim turmas As New List(Of Integer)
        For Each row As DataGridViewRow In dgvTurmasComApoios.Rows
            ' Only rows whose checkbox cell is True are kept. For example, rows A (checked) and B
            ' (unchecked) give a list holding only A's IDTurma.
            If (row.Cells(dgtchkImprimeTurma.Name).Value = True) Then
                Dim turma As RefeicoesService.Turma = row.Tag
                turmas.Add(turma.IDTurma)
            End If
        Next
        Return turmas
    End Function
    Private Sub JEscolheTurmasRegimeAlimentar_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Dispose()
    End Sub

    Private Sub cbxAnos_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbxAnos.SelectedValueChanged
        ' Skips the reload while FillCbxAnos is still binding.
        If Not fill Then Exit Sub
        LoadDataToGridTurmas()
    End Sub

    Private Sub chkBoxSelecionarTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkBoxSelecionarTodos.CheckedChanged
        Dim _Checked As Boolean = chkBoxSelecionarTodos.Checked

        For Each row As DataGridViewRow In dgvTurmasComApoios.Rows
            row.Cells(dgtchkImprimeTurma.Name).Value = _Checked
        Next
        dgvTurmasComApoios.Update()

    End Sub

    Private Sub ckbTodasAsTurmas_CheckedChanged(sender As Object, e As EventArgs) Handles ckbTodasAsTurmas.CheckedChanged
        ' When all classes is ticked, the manual selection controls are disabled, but the checked
        ' IDs are still collected and sent alongside the flag.
        GroupBox1.Enabled = Not ckbTodasAsTurmas.Checked
        cbxAnos.Enabled = Not ckbTodasAsTurmas.Checked
        dgvTurmasComApoios.Enabled = Not ckbTodasAsTurmas.Checked
        chkBoxSelecionarTodos.Enabled = Not ckbTodasAsTurmas.Checked
        GroupBox5.Enabled = Not ckbTodasAsTurmas.Checked
    End Sub

    Private Sub btnExcel_Click(sender As Object, e As EventArgs) Handles btnExcel.Click
        ' Same flow as the print button, but the result requests Excel output.
        Dim turmas As List(Of Integer) = GetLTurmas()
        Me.Close()
        Me.Dispose()
        If (SelecionouTurmas IsNot Nothing) Then
            SelecionouTurmas.Invoke(New RetornoRegimeAlimentarParaImpressao(ckbTodasAsTurmas.Checked, turmas, InovarMais.Core.Shared.DownloadContentType.Excel))
        End If
    End Sub
End Class
