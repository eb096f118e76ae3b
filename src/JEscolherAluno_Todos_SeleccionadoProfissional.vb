''' <summary>
''' A dialog asks whether to act on the selected student or on all students, with optional Word or
''' Excel output, a signature flag and a short-name flag, and reports the choice through the
''' PodeImprimir callback after closing itself. PopulateForm sets the two scope labels and which
''' extra options are visible, and should run before the form is shown. When the Word option is
''' hidden, ticking either scope checkbox ends the dialog at once; otherwise the print button does.
''' </summary>
Public Class JEscolherAluno_Todos_SeleccionadoProfissional
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' The arguments are, in order: all students, Word, Excel, signature, short name.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, Boolean, Boolean)

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        Dispose()
        Close()
        If (PodeImprimir IsNot Nothing) Then
            ' The first argument reflects only CkbTodosAlunos, so if neither scope box is ticked,
            ' the result is reported the same as for the selected student.
            PodeImprimir(CkbTodosAlunos.Checked, chkWord.Checked, chkExcel.Checked, chkAssinaturaServicosAdministracaoEscolar.Checked, chkNomeReduzido.Checked)
        End If
    End Sub

    Private Sub CkbAlunoSeleccionado_CheckedChanged(sender As Object, e As EventArgs) Handles CkbAlunoSeleccionado.CheckedChanged
        If CkbAlunoSeleccionado.Checked Then
            CkbTodosAlunos.Checked = False

            ' A hidden Word option also means a hidden print button (see PopulateForm), so this
            ' tick is the only way to finish.
            If Not chkWord.Visible Then
                Dispose()
                Close()
                If (PodeImprimir IsNot Nothing) Then
                    PodeImprimir(False, chkWord.Checked, chkExcel.Checked, chkAssinaturaServicosAdministracaoEscolar.Checked, chkNomeReduzido.Checked)
                End If
            End If

        End If
    End Sub

    Private Sub CkbTodosAlunos_CheckedChanged(sender As Object, e As EventArgs) Handles CkbTodosAlunos.CheckedChanged
        If CkbTodosAlunos.Checked Then
            CkbAlunoSeleccionado.Checked = False

            If Not chkWord.Visible Then
                Dispose()
                Close()
                If (PodeImprimir IsNot Nothing) Then
                    PodeImprimir(True, chkWord.Checked, chkExcel.Checked, chkAssinaturaServicosAdministracaoEscolar.Checked, chkNomeReduzido.Checked)
                End If
            End If

        End If
    End Sub

    Public Sub PopulateForm(ByVal DescricaoSoUm As String, ByVal DescricaoTodos As String, ByVal MostraWord As Boolean, ByVal MostraExcel As Boolean, ByVal MostraAssinaturaServicosAdministracaoEscolar As Boolean)
        Me.CkbAlunoSeleccionado.Text = DescricaoSoUm
        Me.CkbTodosAlunos.Text = DescricaoTodos
        Me.chkAssinaturaServicosAdministracaoEscolar.Visible = MostraAssinaturaServicosAdministracaoEscolar
        Me.chkWord.Visible = MostraWord
        Me.chkExcel.Visible = MostraExcel
        ' The print button is tied to the Word option, not to Excel.
        Me.BtImprimir.Visible = MostraWord
    End Sub

    Private Sub chkWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkWord.CheckedChanged
        If chkWord.Checked Then
            ' This only clears Excel when Word becomes ticked, so both may end up unticked, but
            ' never both ticked.
            chkExcel.Checked = Not chkWord.Checked
        End If
    End Sub

    Private Sub chkExcel_CheckedChanged(sender As Object, e As EventArgs) Handles chkExcel.CheckedChanged
        If chkExcel.Checked Then
            chkWord.Checked = Not chkExcel.Checked
        End If
    End Sub

    Private Sub JEscolherAluno_Todos_SeleccionadoProfissional_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dispose()
    End Sub
End Class
