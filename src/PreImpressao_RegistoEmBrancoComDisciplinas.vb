' Print writes ckbImp, chkImpDisciplinas and a page-count choice into the shared options object;
' BadDataOn never reports errors.
Imports Gizmox.WebGUI.Forms


Public Class PreImpressao_RegistoEmBrancoComDisciplinas
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim badDataList As New List(Of String)
        Return badDataList
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

        opcoes.RegistoEmBranco = Me.ckbImp.Checked

        opcoes.RegistoEmBrancoComDisciplinas = Me.chkImpDisciplinas.Checked

        ' Stays 0 if no rbtPag button is checked; later checks override earlier ones, so the
        ' highest checked number wins.
        Dim idx As Integer = 0
        If Me.rbtPag1.Checked Then
            idx = 1
        End If
        If Me.rbtPag2.Checked Then
            idx = 2
        End If
        If Me.rbtPag3.Checked Then
            idx = 3
        End If
        opcoes.RegistoEmBrancoComDisciplinasNumeroPaginas = idx
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    ''' <summary>
    ''' Shows GroupBox1 only while chkImpDisciplinas is checked; Print reads the page buttons
    ''' regardless.
    ''' </summary>
    Private Sub chkImpDisciplinas_CheckedChanged(sender As Object, e As EventArgs) Handles chkImpDisciplinas.CheckedChanged
        GroupBox1.Visible = chkImpDisciplinas.Checked
    End Sub
End Class
