' Shows a class's students in a grid so the user can tick the ones to print, then passes the
' ticked students to a caller-supplied callback. The caller first calls PopulateForm with a list,
' or an empty list and a class key. When the list is empty, PopulateForm loads the students from
' the web service and orders them by name or by order number, depending on configuration. FillDG
' builds one row per student and stores the student object in the row's Tag. The OK button then
' reads those Tags back from the ticked rows.
#Region "Imports"

Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs

#End Region


Public Class JEscolherDadosP123
    Inherits FormBase

#Region "Declaração de Eventos"

    ''' <summary>
    ''' Invoked by btnOK_Click with the ticked students and chkValoresHoras.Checked; if it is left
    ''' unset, OK just closes the form.
    ''' </summary>
    Public EscolheuAlunos As Action(Of List(Of DTOAlunoTurma_InovarAlunos), Boolean)

#End Region

#Region "Fields"

    Private sTurma As New TurmaWebService
    Private _ListaAlunos As New List(Of DTOAlunoTurma_InovarAlunos)

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' A non-empty L is shown as given, in its own order; only a Nothing or empty L triggers the
    ''' fetch and the sort.
    ''' </summary>
    Public Sub PopulateForm(L As List(Of DTOAlunoTurma_InovarAlunos), FKTurma As Integer)
        _ListaAlunos = L
        If _ListaAlunos Is Nothing OrElse _ListaAlunos.Count = 0 Then
            _ListaAlunos = sTurma.GetListaAlunosTurma_InovarAlunos(FKTurma)
            If ApplicationHelper.GetFromApplication().Config_profissional.NumPautaTurmaProcesso = True Then
                _ListaAlunos = _ListaAlunos.OrderBy(Function(x) x._NomeAluno).ToList
            Else
                _ListaAlunos = _ListaAlunos.OrderBy(Function(x) x._NumOrdem).ToList
            End If
        End If
        FillDG()
    End Sub

    Public Sub FillDG()
        Me.Cursor = Cursors.WaitCursor
        DGAlunos.Clear()
        For Each _alunos As DTOAlunoTurma_InovarAlunos In _ListaAlunos
            Dim Mensagem = _alunos._NomeAluno
            ' A student with a status shows "Name - Status (Date)"; otherwise the row shows only
            ' the name.
            If _alunos._SituacaoMatricula <> "" Then
                Mensagem = Mensagem & " - " & _alunos._SituacaoMatricula & " (" & _alunos._DataSituacaoMatricula & ")"
            End If
            DGAlunos.Rows.Add(_alunos._Processo, Mensagem, False)
            ' Keeps the student object on its row so btnOK_Click can collect ticked students
            ' without a lookup.
            DGAlunos.LastRow.Tag = _alunos
        Next
        DGAlunos.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.[True]
        DGAlunos.AutoResizeRows()
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region "Private Methods"

    Private Sub DGAlunos_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGAlunos.CellClick
        ' Row index -1 is the header, so OK is enabled only by a click on a data row.
        If e.RowIndex <> -1 Then
            btnOK.Enabled = True
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim ListaEscolhidos As New List(Of DTOAlunoTurma_InovarAlunos)
        If DGAlunos.Rows.Count = 0 Then
            MyMsg.W("Não existem alunos para imprimir", "Impressões")
            Return
        Else
            For Each Linha As DataGridViewRow In DGAlunos.Rows
                If CBool(Linha.Cells(dgtImprimir.Name).Value) = True Then
                    Dim AtrbAlunoTurma As DTOAlunoTurma_InovarAlunos = Linha.Tag
                    ListaEscolhidos.Add(AtrbAlunoTurma)
                End If
            Next
        End If

        If ListaEscolhidos.Count = 0 Then
            MyMsg.W("Não existem alunos para imprimir", "Impressões")
            Return
        Else
            ' The closing handler is removed so Close does not trigger its Dispose; Dispose is
            ' called directly, and the callback runs after the form is gone.
            RemoveHandler FormClosing, AddressOf JEscolherDadosP123_FormClosing
            Close()
            Dispose()
            If EscolheuAlunos IsNot Nothing Then
                EscolheuAlunos.Invoke(ListaEscolhidos, chkValoresHoras.Checked)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets the tick cell of every row to the given value; driven by chkTodos.
    ''' </summary>
    Private Sub ColocaRetiraVistos(SeleccionarTodos As Boolean)

        For Each Linha As DataGridViewRow In DGAlunos.Rows
            Linha.Cells(dgtImprimir.Name).Value = SeleccionarTodos
        Next
        DGAlunos.Update()

    End Sub

    Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.CheckedChanged

        ColocaRetiraVistos(chkTodos.Checked)

    End Sub

    Private Sub JEscolherDadosP123_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dispose()
    End Sub

#End Region


End Class
