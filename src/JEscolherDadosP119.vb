' A form where the user picks a school year and any of three year-level checkboxes, then sees the
' matching available classes in a grid with a tick column. The ticked classes' keys and the filter
' settings are passed to the PodeImprimir callback. PopulateForm must run first. It fills the year
' combo while Inicio is True, which mutes the change handlers. After that, any year or checkbox
' change reloads the grid through PreencheListaCursos.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL.DAL

Public Class JEscolherDadosP119
    Inherits FormBase

    ''' <summary>
    ''' Receives the year text, the four checkbox states and the ticked PK_Turma values.
    ''' </summary>
    Public PodeImprimir As Action(Of String, Boolean, Boolean, Boolean, Boolean, List(Of Int32))
    ''' <summary>
    ''' While True, the change handlers below return early, so setup does not trigger reloads.
    ''' </summary>
    Dim Inicio As Boolean = True
    Dim sTurma As New TurmaService

#Region "Load / Dispose"


    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

#End Region
    Private Sub PreencheListaCursos()
        ' The grid stays empty when no year is selected or no checkbox is ticked. Each ticked box
        ' adds its own code, so ticking 10 and 12 sends [14, 16].
        Me.DGCursos.Clear()
        Dim Anos As New List(Of Int32)
        Dim CurrentCtx = ApplicationHelper.GetFromApplication()

        If chkTurmas10.Checked Then Anos.Add(14)
        If chkTurmas11.Checked Then Anos.Add(15)
        If chkTurmas12.Checked Then Anos.Add(16)


        If cmbAnoLetivo.SelectedItem IsNot Nothing Then
            If Anos.Count <> 0 Then
                Me.Cursor = Cursors.WaitCursor
                For Each itm In sTurma.GetListaTurmasDisponiveis(CurrentCtx.Escola.ID, CInt(cmbAnoLetivo.SelectedValue), Anos, CurrentCtx.Config_profissional.AnoCurricular123)
                    DGCursos.Rows.Add(False, itm.Nome_Curso, itm.Ano_Turma)
                    ' The row keeps its DTOTurmas so the print handler can read PK_Turma.
                    DGCursos.LastRow.Tag = itm
                Next
                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub


    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        Dim ListaTurmas = New List(Of Int32)

        ' Actualizar a lista de turmas seleccionadas
        DGCursos.Update()

        For Each Linha As DataGridViewRow In DGCursos.Rows
            If CBool(Linha.Cells(dgtUsar.Name).Value) Then
                Dim itm = (CType(Linha.Tag, DTOTurmas))
                ListaTurmas.Add(itm.PK_Turma)
            End If
        Next

        ' If nothing is ticked, the user is warned and the form stays open.
        If ListaTurmas.Count = 0 Then
            MyMsg.W("Não indicou nenhum Curso.", "Impressões")
            Exit Sub
        End If
        '
        ' Imprimir  
        '
        Me.Dispose()
        Me.Close()
        If PodeImprimir IsNot Nothing Then
            PodeImprimir(cmbAnoLetivo.GetItemText(cmbAnoLetivo.SelectedItem), chkTurmas10.Checked, chkTurmas11.Checked, chkTurmas12.Checked, chkNovoAluno.Checked,
                         ListaTurmas)
        End If
    End Sub


    Public Sub PopulateForm()
        'Chama a funçao para preencher a combo do ano lectivo   
        Inicio = True
        UtilsProfissional.PreencheComboAnoLectivo(cmbAnoLetivo, False)
        ' The initial selection runs with Inicio True, so Tag keeps -1000. The next year change
        ' then differs from it and loads the grid.
        cmbAnoLetivo.Tag = -1000
        cmbAnoLetivo.SelectedValue = SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro
        Inicio = False
    End Sub

    Private Sub cmbAnoLetivo_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbAnoLetivo.SelectedValueChanged
        If (Not Inicio) And (Not cmbAnoLetivo.SelectedItem Is Nothing) Then
            ' Tag holds the last loaded year, so reselecting the same year does not reload.
            If CStr(cmbAnoLetivo.Tag) <> CStr(cmbAnoLetivo.SelectedValue) Then
                cmbAnoLetivo.Tag = cmbAnoLetivo.SelectedValue
                PreencheListaCursos()
            End If
        End If
    End Sub

    ''' <summary>
    ''' All three checkbox handlers behave the same way.
    ''' </summary>
    Private Sub chkTurmas10_CheckedChanged(sender As Object, e As EventArgs) Handles chkTurmas10.CheckedChanged
        If Inicio Then Exit Sub
        PreencheListaCursos()
    End Sub

    Private Sub chkTurmas11_CheckedChanged(sender As Object, e As EventArgs) Handles chkTurmas11.CheckedChanged
        If Inicio Then Exit Sub
        PreencheListaCursos()
    End Sub

    Private Sub chkTurmas12_CheckedChanged(sender As Object, e As EventArgs) Handles chkTurmas12.CheckedChanged
        If Inicio Then Exit Sub
        PreencheListaCursos()
    End Sub


End Class
