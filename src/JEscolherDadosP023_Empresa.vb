Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
''' <summary>
''' Lists the traineeships (companies) of one FCT enrolment; the ticked ones are passed to PodeImprimir.
''' </summary>
Public Class JEscolherDadosP023_Empresa

    Public PodeImprimir As Action(Of List(Of DTOAlunosFCTEstagio))

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub BtImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click
        Dim Estagios As New List(Of DTOAlunosFCTEstagio)
        For Each r As DataGridViewRow In DG.Rows
            ' Tag holds the DTOAlunosFCTEstagio set in PopulateForm.
            If CBool(r.Cells(ckbEmpresa.Index).Value) = True Then
                Estagios.Add(CType(r.Tag, DTOAlunosFCTEstagio))
            End If
        Next
        If Estagios.Count = 0 Then
            MyMsg.W("Não indicou nenhuma empresa", "Imprimir")
            Exit Sub
        End If
        Me.Dispose()
        Me.Close()
        If Me.PodeImprimir IsNot Nothing Then
            Me.PodeImprimir(Estagios)
        End If
    End Sub

    Public Sub PopulateForm(ByVal IDMatriculaFCT As Integer)
        Me.Cursor = Cursors.WaitCursor
        Dim Estagios = (New FCTService).GetEstagiosAlunosFCT({IDMatriculaFCT}.ToList)
        For Each Estagio As DTOAlunosFCTEstagio In Estagios
            Me.DG.Rows.Add(Estagio._NomeEmpresa)
            Me.DG.LastRow.Tag = Estagio
        Next
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' chkTodas ticks or clears every company row at once.
    ''' </summary>
    Private Sub chkTodas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTodas.CheckedChanged
        For Each row As DataGridViewRow In Me.DG.Rows
            row.Cells(ckbEmpresa.Index).Value = chkTodas.Checked
        Next
    End Sub

End Class
