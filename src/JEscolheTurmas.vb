' Shows a dialog for choosing school classes by school year and passes the chosen ones to whoever
' listens. PopulateForm must run first: it binds the year combo box, then fills the grid with the
' current school's classes for the session's academic year that belong to the selected year. Each
' grid row keeps its class object in Tag. Picking another year reloads the grid, the select-all
' box ticks or clears every row, and the print button gathers the ticked classes and raises
' SelecionouTurma.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Public Class JEscolheTurmas
    Inherits FormBase

    Dim sTurmas As New InovarServices.EnsinoBasico.TurmaService
    ''' <summary>
    ''' Stays False while the combo box is being bound, so selection changes fired during binding
    ''' don't reload the grid.
    ''' </summary>
    Dim fill As Boolean

    Public Event SelecionouTurma(ByVal idAnoEscolar As Integer, ByVal lTurmas As List(Of InovarServices.DALDTOs.DTOTurmas))

    Public Sub PopulateForm()

        FillCbxAnos()
        LoadDataToGridTurmas()

    End Sub

    Private Sub FillCbxAnos()
        Dim dtSource As New System.Data.DataTable

        fill = False

        dtSource.Columns.Add("key", GetType(Integer))
        dtSource.Columns.Add("value", GetType(String))
        dtSource.AcceptChanges()
        Dim sGruposAno As New InovarServices.EnsinoBasico.CurriculosServiceNovoLayout()

        ' The key is matched against each class's FK_Ano, and the label is the key minus four, so
        ' key 5 shows "1º" and key 16 shows "12º".
        dtSource.Rows.Add({5, "1º"})
        dtSource.Rows.Add({6, "2º"})
        dtSource.Rows.Add({7, "3º"})
        dtSource.Rows.Add({8, "4º"})
        dtSource.Rows.Add({9, "5º"})
        dtSource.Rows.Add({10, "6º"})
        dtSource.Rows.Add({11, "7º"})
        dtSource.Rows.Add({12, "8º"})
        dtSource.Rows.Add({13, "9º"})
        dtSource.Rows.Add({14, "10º"})
        dtSource.Rows.Add({15, "11º"})
        dtSource.Rows.Add({16, "12º"})

        dtSource.AcceptChanges()
        cbxAnos.DataSource = dtSource.DefaultView
        cbxAnos.ValueMember = "key"
        cbxAnos.DisplayMember = "value"

        fill = True
    End Sub

    Private Sub LoadDataToGridTurmas()

        Dim shelper As SessionHelper = SessionHelper.GetFromSession()
        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()
        dgvTurmasComApoios.Rows.Clear()


        For Each turma In sTurmas.DaListaTurmas(appHelper.Escola.ID, shelper.AnoLectivo.Inteiro).Where(Function(x) x.FK_Ano = cbxAnos.SelectedValue)
            dgvTurmasComApoios.Rows.Add({turma.NomeTurma, False})
            ' The class object is kept here so the print handler can take it back without another
            ' lookup.
            dgvTurmasComApoios.LastRow.Tag = turma
        Next

        dgvTurmasComApoios.Update()

    End Sub


    Private Sub btImprimir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btImprimir.Click

        Dim lTurmas As New List(Of InovarServices.DALDTOs.DTOTurmas)

        For Each row As DataGridViewRow In dgvTurmasComApoios.Rows

            ' Rows start with the checkbox cell set to False, so only rows ticked by the user or
            ' by select-all are collected.
            If row.Cells(dgtchkImprimeTurma.Name).Value = True Then

                Dim turma As InovarServices.DALDTOs.DTOTurmas = row.Tag
                lTurmas.Add(turma)

            End If

        Next

        Me.Close()
        Me.Dispose()
        ' The list may be empty when no row is ticked, and the year passed is the combo box's
        ' selected key.
        RaiseEvent SelecionouTurma(cbxAnos.SelectedValue, lTurmas)

    End Sub


    Private Sub cbxAnos_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbxAnos.SelectedValueChanged

        If fill Then
            LoadDataToGridTurmas()
        End If

    End Sub

    Private Sub chkBoxSelecionarTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkBoxSelecionarTodos.CheckedChanged

        Dim selected As Boolean = chkBoxSelecionarTodos.Checked

        For Each row As DataGridViewRow In dgvTurmasComApoios.Rows
            row.Cells(dgtchkImprimeTurma.Name).Value = selected
        Next
        dgvTurmasComApoios.Update()

    End Sub

End Class
