''' <summary>
''' Lets the user pick a class from the entries in listaC and choose print options, then passes them
''' to the PodeImprimir callback. PopulateForm must be called after listaC is set, because it builds
''' the combo from that list, with each entry's numeric ID as the value. The print handler requires
''' a selection, then closes the form after running the callback.
''' </summary>
Public Class JEscolherDadosP078
    Inherits InovarMais.Core.Web.FormBase

    Dim sTurma As New InovarProfissionalDAL.DAL.TurmaService()
    <ComponentModel.Browsable(False)> Public Property listaC() As List(Of String)

    Private Sub PreencheComboCursoTurma()

        Dim dt As New DataTable
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("Valor", GetType(String))

        For i = 0 To listaC.Count - 1
            ' Each entry is split on "#": part 0 holds the ID and part 2 the label, so every entry
            ' needs at least three parts.
            Dim turma = Split(listaC.Item(i), "#")

            Dim d2 = Utils.CInteger(turma(0))
            ' Keeps only the label text before its first "(", so "Turma A (x)" becomes " » Turma A
            ' (…)", with the start and end years returned for that ID inside the brackets.
            Dim TurmaFim = " » " & Trim(Mid(turma(2), 1, InStr(turma(2), "(", CompareMethod.Text) - 1)) & " (" & sTurma.DaAnoInicioFimCurso(d2) & ")"
            dt.Rows.Add(d2, TurmaFim)

        Next

        dt.AcceptChanges()

        Gui.FillCombo(Me.cmbTurmas, dt, "Valor", "ID")

        Me.cmbTurmas.TabIndex = 0
        ' Leaving nothing selected makes the check in the print handler force an explicit choice.
        Me.cmbTurmas.SelectedItem = Nothing

    End Sub

    Public Sub PopulateForm()
        PreencheComboCursoTurma()
    End Sub

    Private Sub BtGravar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click

        If Me.cmbTurmas.SelectedItem Is Nothing Then
            MyMsg.W("Não escolheu o curso.", "Impressões")
            cmbTurmas.Focus()
            Exit Sub
        End If

        If PodeImprimir IsNot Nothing Then
            PodeImprimir.Invoke(Utils.CInteger(Me.cmbTurmas.SelectedValue), chkWord.Checked, chkExcel.Checked, txtObservacoes.Text, chkDatasMatricula.Checked, chkAssinaCoordenadoraTecnica.Checked)
        End If

        Me.Dispose()
        Me.Close()

    End Sub

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub chkWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkWord.CheckedChanged

        ' Word and Excel exclude each other, and unchecking one leaves the other as it is.
        If chkWord.Checked Then chkExcel.Checked = False

    End Sub

    Private Sub chkExcel_CheckedChanged(sender As Object, e As EventArgs) Handles chkExcel.CheckedChanged

        If chkExcel.Checked Then chkWord.Checked = False

    End Sub

    Public PodeImprimir As Action(Of Integer, Boolean, Boolean, String, Boolean, Boolean)
End Class
