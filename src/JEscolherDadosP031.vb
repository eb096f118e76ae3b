' Lets the user pick students of one class for printing and hands the choice back through a
' callback. PopulateForm loads the class's students, sorts them and calls FillDG, which fills the
' grid and stores each student record in its row's Tag. Ticking chkTodos ticks or clears every
' row. The print button reads the enrollment IDs of the ticked rows, closes the form and then
' calls PodeImprimir with them.
Imports InovarProfissionalDAL

Public Class JEscolherDadosP031

    ''' <summary>
    ''' Arguments passed: the all-classes flag, the chosen enrollment IDs, and whether to show the
    ''' student's name.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, List(Of Integer), Boolean)
    Private sTurma As New InovarProfissionalDAL.DAL.TurmaWebService
    Private _ListaAlunos As New List(Of DALDTOs.DTOAlunoTurma_InovarAlunos)

    Private Sub BtFechar_Click(sender As System.Object, e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub BtGravar_Click(sender As System.Object, e As System.EventArgs) Handles BtImprimir.Click

        Dim ListaalunosTurma As New List(Of Integer)

        ' With all classes checked, the grid is not read and an empty ID list is passed on.
        If Not CkbTodasTurmas.Checked Then
            If Me.DGAlunos.Rows.Count = 0 Then
                MyMsg.W("Não existem alunos para imprimir", "Impressões")
                Exit Sub
            End If

            For Each row As Gizmox.WebGUI.Forms.DataGridViewRow In Me.DGAlunos.Rows
                If CBool(row.Cells(dgtImprimir.Name).Value) Then
                    Dim aluno As DALDTOs.DTOAlunoTurma_InovarAlunos = CType(row.Tag, DALDTOs.DTOAlunoTurma_InovarAlunos)
                    ListaalunosTurma.Add(aluno._IDMatricula)
                End If
            Next

            If ListaalunosTurma.Count = 0 Then
                MyMsg.W("Não existem alunos para imprimir", "Impressões")
                Exit Sub
            End If

        End If

        Me.Dispose()
        Me.Close()

        ' The callback runs only after the form has been closed.
        If PodeImprimir IsNot Nothing Then
            PodeImprimir(CkbTodasTurmas.Checked, ListaalunosTurma, chkMostraNomeAluno.Checked)
        End If

    End Sub

    Sub PopulateForm(ByVal FKTurma As Integer)

        _ListaAlunos = sTurma.GetListaAlunosTurma_InovarAlunos(FKTurma)

        ' Students are sorted by name when this setting is on, otherwise by their order number.
        If ApplicationHelper.GetFromApplication.Config_profissional.NumPautaTurmaProcesso Then
            _ListaAlunos = _ListaAlunos.OrderBy(Function(x) x._NomeAluno).ToList
        Else
            _ListaAlunos = _ListaAlunos.OrderBy(Function(x) x._NumOrdem).ToList
        End If


        FillDG()

    End Sub

    Sub FillDG()

        Dim alunoImprime As String

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        UiExtensions.Clear(DGAlunos)

        For Each item In _ListaAlunos

            alunoImprime = item._NomeAluno
            ' A non-empty status produces, for example, "Name - Status (date)".
            If item._SituacaoMatricula <> "" Then
                alunoImprime &= " - " & item._SituacaoMatricula & " (" & item._DataSituacaoMatricula & ")"
            End If
            DGAlunos.Rows.Add(item._Processo,
                              alunoImprime, False)

            ' The Tag holds the student record so the print button can read its _IDMatricula back.
            UiExtensions.LastRow(DGAlunos).Tag = item
        Next

        DGAlunos.RowsDefaultCellStyle.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.True

        Me.DGAlunos.AutoResizeRows()

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub

    Private Sub ColocaRetiraVistos(ByVal SeleccionarTodos As Boolean)

        For Each row As Gizmox.WebGUI.Forms.DataGridViewRow In Me.DGAlunos.Rows
            row.Cells(dgtImprimir.Name).Value = SeleccionarTodos
        Next

        Me.DGAlunos.Update()

    End Sub

    Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.CheckedChanged
        ColocaRetiraVistos(chkTodos.Checked)
    End Sub
End Class
