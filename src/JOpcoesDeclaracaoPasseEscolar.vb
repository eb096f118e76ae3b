' Shows a picker for school-pass declarations, with one grid row per student, a checkbox, a reason
' combo and a free-text reason cell. PopulateForm must run first: it fills the combo's choices and
' stores each student object in its row's Tag. Ticking a row makes its combo editable. Picking
' reason code 5, or double-clicking the text cell, opens JMotivo to edit that text. The print
' button gathers the ticked rows, closes the form and passes the chosen format and students to
' OpccoesEscolhidas.
Imports System.Linq.Expressions
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions

Public Class JOpcoesDeclaracaoPasseEscolar
    ''' <summary>
    ''' Callback run after printing with the file extension, the content type and the ticked
    ''' students.
    ''' </summary>
    Public OpccoesEscolhidas As Action(Of String, DownloadContentType, List(Of DadosAmbitoServicoTransporteEscolar))
    Public Sub PopulateForm(alunos As List(Of DadosAmbitoServicoTransporteEscolar))
        ' Passing 0 as the id means a row starts ticked only if its student's IdAluno is 0.
        Me.PopulateForm(alunos, 0)
    End Sub
    Public Sub PopulateForm(alunos As List(Of DadosAmbitoServicoTransporteEscolar), idAlunoSelecionado As Integer)

        DG.Clear()
        FillComboMotivos()
        For Each d In alunos
            Dim row As Integer = DG.Rows.Add()
            Dim rowItem As DataGridViewRow = DG.Rows(row)
            If idAlunoSelecionado = d.IdAluno Then
                rowItem.Cells(colSelect.Index).Value = True
            End If
            rowItem.Cells(colNumero.Index).Value = d.NumeroOrdem
            rowItem.Cells(colNomeAluno.Index).Value = d.NomeAluno
            ' Each row starts with the SemMotivo reason; its integer value matches the combo's
            ' "Key" column.
            rowItem.Cells(cmbMotivos.Index).Value = CInteger(DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.SemMotivo)
            rowItem.Cells(colOutroMotivo.Index).ToolTipText = "Duplo click para inserir/alterar o motivo"
            ' The Tag keeps the student object so btImprimir_Click can read it back without
            ' rebuilding it from the cells.
            rowItem.Tag = d
        Next
        AddCheckAllToGrid(DG)
    End Sub

    Private Sub AddCheckAllToGrid(dg As DataGridView)
        Dim CheckAll As New DataGridViewCheckAll
        CheckAll.Populate(dg, colSelect, False, Nothing, False)
        dg.Parent.Controls.Add(CheckAll)
        CheckAll.BringToFront()
    End Sub

    Sub FillComboMotivos()
        Dim dt As New DataTable
        dt.Columns.Add("Key", GetType(Integer))
        dt.Columns.Add("Value", GetType(String))
        dt.AcceptChanges()
        ' Adds one row per enum member: the integer value is the key and GetDescription is the
        ' shown text.
        For Each c As DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar In System.Enum.GetValues(GetType(DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar))
            dt.Rows.Add(CInteger(c), c.GetDescription)
        Next
        dt.AcceptChanges()
        Gui.FillCombo(cmbMotivos, dt, "Value", "Key")
        cmbMotivos.TrySetAutoDropDownWidthAccurate(0)
    End Sub


    Private Sub DG_CellValueChanged(sender As Object, e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles DG.CellValueChanged
        If DG.SkipCellClick(e) Then Exit Sub

        If e.ColumnIndex = colSelect.Index Then
            ' The reason combo is read-only unless its row is ticked.
            DG(cmbMotivos.Index, e.RowIndex).ReadOnly = Not Utils.CBoolean(DG(colSelect.Index, e.RowIndex).Value)
            DG.Update()
        ElseIf e.ColumnIndex = cmbMotivos.Index Then
            PreencherOutroMotivo(e.RowIndex)
        End If
    End Sub
    Private Sub DG_CellDoubleClick(sender As Object, e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentRow Is Nothing Then Exit Sub
        If e.ColumnIndex = colOutroMotivo.Index Then
            PreencherOutroMotivo(e.RowIndex)
        End If
    End Sub

    Private Sub PreencherOutroMotivo(rowIndex As Integer)
        ' The dialog opens only for a ticked row whose reason code is 5; otherwise the event does
        ' nothing.
        If Utils.CBoolean(DG(colSelect.Index, rowIndex).Value) AndAlso
         CInt(DG(cmbMotivos.Index, rowIndex).Value) = 5 Then
            Dim f As New JMotivo
            f.PopulateForm(Utils.CString(DG(colOutroMotivo.Index, rowIndex).Value))
            ' The lambda captures rowIndex, and it keeps the old text when the dialog returns
            ' Nothing or an empty string.
            AddHandler f.Gravou, Sub(x)
                           If x IsNot Nothing AndAlso Not String.IsNullOrEmpty(x) Then
                               DG(colOutroMotivo.Index, rowIndex).Value = x
                               DG.Update()
                           End If
                       End Sub
            f.ShowDialog()
        End If
    End Sub

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click

        If rbtDoc.Checked = False AndAlso rbtPDF.Checked = False Then
            MyMsg.W("Tem que selecionar um formato.")
            Exit Sub
        End If

        Dim alunos As New List(Of DadosAmbitoServicoTransporteEscolar)
        For Each row As DataGridViewRow In DG.Rows
            ' The double negation keeps only rows whose select cell converts to True.
            If Not CBool(Not row.Cells(colSelect.Index).Value) Then
                Dim d = CType(row.Tag, DadosAmbitoServicoTransporteEscolar)
                d.OpcaoMotivo = CInt(row.Cells(cmbMotivos.Index).Value)
                ' The free text is copied only for OutroMotivo, so other reasons keep whatever
                ' OutroMotivo the object already had.
                If d.OpcaoMotivo = DadosAmbitoServicoTransporteEscolar.MotivosPasseEscolar.OutroMotivo Then
                    d.OutroMotivo = CStr(row.Cells(colOutroMotivo.Index).Value)
                End If
                alunos.Add(d)
            End If
        Next

        ' The format is read before the form is disposed on the next lines.
        Dim formatoDoc As Boolean = rbtDoc.Checked

        ' Detaching the handler stops JMe_FormClosing from disposing the form during Close, since
        ' Dispose is called explicitly just after.
        RemoveHandler Me.FormClosing, AddressOf JMe_FormClosing
        Me.Close()
        Me.Dispose()

        If OpccoesEscolhidas IsNot Nothing Then
            ' The Word choice is sent with a ".zip" extension, the PDF choice with ".pdf".
            OpccoesEscolhidas(If(formatoDoc, ".zip", ".pdf"), If(formatoDoc, DownloadContentType.Word, DownloadContentType.Pdf), alunos)
        End If

    End Sub

    Private Sub JMe_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

End Class
