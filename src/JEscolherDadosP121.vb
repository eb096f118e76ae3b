Imports InovarMais.Core.Web.Framework

Partial Public Class JEscolherDadosP121
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Callback that receives the chosen course ID; if it is left unset, the button only closes the
    ''' form.
    ''' </summary>
    Public PodeImprimir As Action(Of Integer)

#Region "Preenchimento"
    Private Sub PreencheComboCurso(DictCursos As Dictionary(Of Integer, String))
        Dim dt As New DataTable
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("Valor", GetType(String))
        dt.Rows.Add(-1, "<Todos>")
        For Each B As Integer In DictCursos.Keys
            dt.Rows.Add(B, DictCursos.Item(B))
        Next
        dt.AcceptChanges()
        Gui.FillCombo(Me.cmbCurso, dt, "Valor", "ID")
        ' Starting with no selection makes the user pick a course, or the all option, before
        ' printing.
        Me.cmbCurso.SelectedItem = Nothing
    End Sub

    Public Sub PopulateForm(DictCursos As Dictionary(Of Integer, String))
        Me.PreencheComboCurso(DictCursos)
    End Sub
#End Region

#Region "Gravar"

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        If Me.cmbCurso.SelectedItem Is Nothing Then
            MyMsg.W("Não escolheu o Curso.", "Impressões")
            Me.cmbCurso.Focus()
            Return
        Else
            Me.Dispose()
            Me.Close()
            If Not IsNothing(PodeImprimir) Then
                ' Picking the sentinel row passes -1; any other row passes its dictionary key.
                PodeImprimir(CInt(Me.cmbCurso.SelectedValue))
            End If
        End If
    End Sub
#End Region

End Class
