' Lets the user pick one class from a list of "#"-separated records and start a print through a
' caller-supplied callback. PopulateForm stores the records and fills the combo, caching each
' class's ordinance text by ID. Choosing a class copies that cached text into the ordinance box.
' The print button checks that a class is chosen, closes the form and passes the choice and
' options to PodeImprimir.
Imports InovarProfissionalDAL.DAL

Public Class JEscolherDadosP078c
    Private sTurma As New TurmaService
    Private _listaC As New List(Of String)
    ''' <summary>
    ''' Ordinance text per class ID. The first record wins when an ID repeats.
    ''' </summary>
    Private LTurmasPortaria As New Dictionary(Of Integer, String)

    ''' <summary>
    ''' Builds an ID/Valor table from the records. Records whose first field converts to 0 are
    ''' skipped. Any other record needs four fields and a "(" in its description.
    ''' </summary>
    Private Sub PreencheComboCursoTurma()
        Dim dt As New DataTable
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("Valor", GetType(String))

        For K As Integer = 0 To _listaC.Count - 1
            Dim Campos() As String = Split(_listaC(K), "#")
            Dim IDt As Integer = Utils.CInteger(Campos(0))

            If IDt <> 0 Then
                'ID TURMA # NOME TURMA # DESCRICAO # PORTARIA
                Dim Desc As String = " » " & Trim(Mid(Campos(2), 1, InStr(Campos(2), "(", CompareMethod.Text) - 1)) & " (" & sTurma.DaAnoInicioFimCurso(IDt) & ")"
                Dim Portaria As String = Campos(3)

                If Not LTurmasPortaria.ContainsKey(IDt) Then
                    LTurmasPortaria.Add(IDt, Portaria)
                End If

                dt.Rows.Add(IDt, Desc)
            End If
        Next

        dt.AcceptChanges()

        'Apresenta turmas
        Call Gui.FillCombo(cmbTurmas, dt, "Valor", "ID")

        ' Leaves the combo unselected, so the user must choose before printing.
        cmbTurmas.SelectedItem = Nothing
    End Sub

    Public Sub PopulateForm(ByVal ListaC As List(Of String))
        _listaC = ListaC

        PreencheComboCursoTurma()

        txtObservacoes.Focus()

        ' With exactly one record, it is preselected, which also fills the ordinance box through
        ' SelectedValueChanged.
        If _listaC.Count = 1 AndAlso cmbTurmas.Items.Count > 0 Then
            cmbTurmas.SelectedIndex = 0
        End If
    End Sub

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        ' Printing is blocked until a class is selected.
        If cmbTurmas.SelectedItem Is Nothing Then
            MyMsg.W("Não escolheu o curso.", "Impressões")
            cmbTurmas.Focus()
            Exit Sub
        End If

        Me.Dispose()
        Me.Close()

        '                                                                                   0                             1             2               3            4                                 5 Inicio
        If PodeImprimir IsNot Nothing Then PodeImprimir.Invoke(Utils.CInteger(cmbTurmas.SelectedValue), chkWord.Checked, chkExcel.Checked, txtPortaria.Text, txtObservacoes.Text, chkAssinaCoordenadoraTecnica.Checked)
        '                                                                                   0                             1             2               3            4                                   5 Fim
    End Sub

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub chkWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkWord.CheckedChanged
        ' Word and Excel exclude each other, but both may stay unchecked.
        If chkWord.Checked Then
            chkExcel.Checked = False
        End If
    End Sub
    Private Sub chkExcel_CheckedChanged(sender As Object, e As EventArgs) Handles chkExcel.CheckedChanged
        If chkExcel.Checked Then
            chkWord.Checked = False
        End If
    End Sub

    Private Sub cmbTurmas_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTurmas.SelectedValueChanged
        If cmbTurmas.SelectedItem IsNot Nothing Then
            ' Clears the box so a class with no cached ordinance does not keep the previous one's
            ' text.
            txtPortaria.Text = ""

            Dim ID As Integer = CInt(cmbTurmas.SelectedValue)

            If LTurmasPortaria.ContainsKey(ID) Then
                txtPortaria.Text = LTurmasPortaria(ID)
            End If
        End If
    End Sub

    '                                          IDTurma  TudoWord TudoExcel Portaria Obs    AssinaturaCT
    Public PodeImprimir As Action(Of Integer, Boolean, Boolean, String, String, Boolean)
End Class
