' Lists the students of the session's report class in a grid and ticks the student already chosen
' in the session, then hands every ticked student to the print options. Load fills the grid from
' the session's class id, and each grid row keeps its source DataRow in Tag so that Print can read
' the id and name back. BadDataOn blocks printing while no row is ticked.
Imports InovarMais.Core.Extensions.Data

Public Class PreImpressao_AlunosEscolhaMultipla
    Implements ImPrePrintable

    Private Sub PreImpressao_Alunos_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim sessao = SessionHelper.GetFromSession
        GetDTStructure()
        SetDataSource(sessao.Report.FK_Turma, sessao.Report.FK_Aluno, True)
        InovarMais.Core.Web.Style.Styler.ForceApply(dg)
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Function GetDTStructure() As DataTable
        Dim dt As New DataTable
        dt.SetStructure
        Return dt
    End Function

    ''' <summary>
    ''' Grid rows are added in the order of dt's rows, and only the row whose Fk_Aluno equals
    ''' pkAlunoSelecionado starts ticked.
    ''' </summary>
    Private Sub SetDataSource(pkTurma As Integer, pkAlunoSelecionado As Integer, todasAsSituacoes As Boolean)
        Dim s As New InovarServices.EnsinoBasico.MatriculasNovoLayoutService
        Dim dt = s.DaListaAlunosTurma(pkTurma, todasAsSituacoes)
        dt.OrderBy("Nome", True)

        For Each tmpRw As DataRow In dt.Rows
            Dim selecionar As Boolean = False

            If tmpRw.Try("Fk_Aluno", 0) = pkAlunoSelecionado Then
                selecionar = True
            End If

            Dim i As Integer = Me.dg.Rows.Add(selecionar, tmpRw("Nome").ToString)
            Me.dg.Rows.Item(i).Tag = tmpRw
        Next
    End Sub

    Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.CheckedChanged
        dg.CheckUncheckAll(Me.colSelect, chkTodos.Checked, True)
    End Sub

    Private Function AnySelected() As Boolean
        For Each tmRw As Gizmox.WebGUI.Forms.DataGridViewRow In dg.Rows
            ' Value is an Object tested as a condition, so a cell that was never set converts to
            ' False rather than throwing.
            If tmRw.Cells(colSelect.Index).Value Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim l As New List(Of String)
        If Not AnySelected() Then
            l.Add("Tem que selecionar um aluno.")
        End If
        Return l
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Keyed by student id, so if two ticked rows share an id, the later name overwrites the
        ' earlier one instead of raising an error.
        Dim seleccionados As New Dictionary(Of Integer, String)

        For Each tmpRw As Gizmox.WebGUI.Forms.DataGridViewRow In dg.Rows
            If tmpRw.Cells(colSelect.Index).Value Then
                ' A row whose Tag is not a DataRow is skipped even when it is ticked.
                Dim row = TryCast(tmpRw.Tag, DataRow)
                If row IsNot Nothing Then
                    seleccionados(row.Try("Fk_Aluno", 0)) = row.Try("Nome", "")
                End If
            End If
        Next

        opcoes.Alunos = seleccionados
    End Sub
End Class
