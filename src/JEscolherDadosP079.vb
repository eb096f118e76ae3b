' Shows a print-options dialog with four check boxes that act as a mutually exclusive choice, a
' date picker, a class combo and a Word flag, and hands the choices to a caller-supplied callback.
' The caller sets PodeImprimir and calls PopulateForm before showing the form. PopulateForm fills
' the combo with the classes of students returned by the service for the active recovery period,
' using the discipline and module IDs held in the session report settings. The print button checks
' that an option is chosen, invokes the callback and closes the dialog.
Imports InovarDAL
Imports InovarProfissionalDAL
Imports InovarMais
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms

Imports InovarMais.Core.Web
Public Class JEscolherDadosP079
  Inherits FormBase


  Private ServicoEpRecup As New DAL.ProvasRecuperacaoService
  ''' <summary>
  ''' Parameters in order: selected discipline/module flag, all-modules flag, all flag, date text,
  ''' class ID and Word flag. Because it is invoked with ?., nothing happens if the caller leaves it
  ''' unset.
  ''' </summary>
  Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, String, Integer, Boolean)

  Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

    If chkDia.Checked = False And chkDiscModuloSeleccionado.Checked = False And chkTodos.Checked = False And chkTodosModulosDiciplina.Checked = False Then
      MyMsg.W("Não indicou a opção", "Impressões")
      Exit Sub
    End If

    Dim DataSeleccionada As String = ""
    If chkDia.Checked = True Then
      ' The date text is filled only for the day option. It uses the current culture's short date
      ' format; otherwise it stays empty.
      DataSeleccionada = DTPData.Value.ToShortDateString
    End If

    Dim IDTur As Integer = 0
    If Not cmbTurma.SelectedItem Is Nothing Then
      ' The "--" row carries ID 0, so choosing it sends the same value as choosing nothing.
      IDTur = CInt(cmbTurma.SelectedValue)
    End If

    PodeImprimir?.Invoke(chkDiscModuloSeleccionado.Checked, chkTodosModulosDiciplina.Checked, chkTodos.Checked, DataSeleccionada, IDTur, chkWord.Checked)

    ' The callback has already run by this point, so it sees the dialog's values before disposal.
    Me.Dispose()
    Me.Close()

  End Sub

  Public Sub PopulateForm()
    Me.Cursor = Cursors.WaitCursor
    PreencheTurmas()
    Me.Cursor = Cursors.Default
  End Sub

  Private Sub PreencheTurmas()

    Dim s As SessionHelper = SessionHelper.GetFromSession()
    Dim a As ApplicationHelper = ApplicationHelper.GetFromApplication()

    Dim ListaIdsTurmas As New List(Of Integer)
    Dim dtRec As New DataTable

    '1-Recuperar TODAS as turmas que tem alunos com necessidades de recuperação.
    Dim EpRecup As InovarProfissionalDAL.DALDTOs.DTOEpocasRecuperacao = ServicoEpRecup.DaEpocaRecuperacaoActiva(a.Escola.ID, s.AnoLectivoProfissional.AnoLectivoInteiro)
    dtRec.Columns.Add("IDTurma", GetType(Integer))
    dtRec.Columns.Add("Turma", GetType(String))
    dtRec.AcceptChanges()

    ' This placeholder row is added before any class row.
    dtRec.Rows.Add(0, "--")

    ' Runs one service query per discipline ID, always passing the same session module list.
    For Each IDDisciplina As Integer In s.ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao
      '2-Verificar quais as Turmas que tem alunos com necessidades de Recuperação(uma dada disciplina e modulo) -> Preencher combobox
      For Each aluno As InovarProfissionalDAL.DALDTOs.DTOAlunosProvaRecuperacao In ServicoEpRecup.DaListaAlunosClassificacaoProvaRecuperacao(EpRecup.PK_EpocaRecuperacao, New List(Of Integer) From {IDDisciplina}, s.ReportProfissional.Reporting_FK_Modulo_EpocaRecuperacao, a.Config_profissional.AnoCurricular123)
        Dim IDTurma As Integer = aluno.FK_Turma
        ' A class met again through another student or discipline is skipped, so each class
        ' appears once.
        If Not ListaIdsTurmas.Contains(IDTurma) Then
          Dim anoletivo As Integer = (New DAL.TurmaWebService).GetAnoLetivoTurma(IDTurma)
          ' For school year Y the label reads "Turma (Y/NN)", where NN is the last two digits of
          ' Y+1.
          dtRec.Rows.Add(IDTurma, aluno.Turma & " (" & CStr(anoletivo) & "/" & Strings.Right(CStr(anoletivo + 1), 2) & ")")
          dtRec.AcceptChanges()
        End If
        ListaIdsTurmas.Add(IDTurma)
      Next
    Next

    Dim dv As DataView = dtRec.DefaultView
    dv.Sort = "Turma"
    Gui.FillCombo(cmbTurma, dv.ToTable, "Turma", "IDTurma")
    ' Starts with nothing selected, so IDTur stays 0 until the user picks a class.
    cmbTurma.SelectedItem = Nothing

  End Sub

  ''' <summary>
  ''' Checking any option clears the other three. Unchecking clears nothing, so all four can end up
  ''' unchecked, which the print handler rejects.
  ''' </summary>
  Private Sub chkDia_CheckedChanged(sender As Object, e As EventArgs) Handles chkDia.CheckedChanged
    DTPData.Visible = chkDia.Checked
    If chkDia.Checked = True Then
      chkDiscModuloSeleccionado.Checked = False
      chkTodos.Checked = False
      chkTodosModulosDiciplina.Checked = False
    End If
  End Sub

  Private Sub chkDiscModuloSeleccionado_CheckedChanged(sender As Object, e As EventArgs) Handles chkDiscModuloSeleccionado.CheckedChanged
    If chkDiscModuloSeleccionado.Checked = True Then
      chkDia.Checked = False
      chkTodos.Checked = False
      chkTodosModulosDiciplina.Checked = False
    End If
  End Sub

  Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.CheckedChanged
    If chkTodos.Checked = True Then
      chkDiscModuloSeleccionado.Checked = False
      chkDia.Checked = False
      chkTodosModulosDiciplina.Checked = False
    End If
  End Sub

  Private Sub chkTodosModulosDiciplina_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodosModulosDiciplina.CheckedChanged
    If chkTodosModulosDiciplina.Checked = True Then
      chkDiscModuloSeleccionado.Checked = False
      chkTodos.Checked = False
      chkDia.Checked = False
    End If
  End Sub

End Class
