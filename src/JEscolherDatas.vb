' Offers a date choice for printing: PopulateForm fills a combo with an "<Todas>" entry followed
' by each string in listaDatas. The print button reads the chosen value and the Word checkbox,
' then closes and disposes the form. Only after that does it hand both values to the PodeImprimir
' callback. listaDatas must be assigned before PopulateForm is called.
Option Explicit On
Option Strict On

Imports Gizmox.WebGUI.Forms

Public Class JEscolherDatas
  Inherits InovarMais.Core.Web.FormBase

  'Propriedades
  '____________________________________________________________________________________________________
  <ComponentModel.Browsable(False)>
  Public Property listaDatas As List(Of String)

  ''' <summary>
  ''' Optional callback that receives the selected date value and whether Word was checked; it is
  ''' skipped when unassigned.
  ''' </summary>
  Public PodeImprimir As Action(Of String, Boolean)

  'Métodos Privados
  '____________________________________________________________________________________________________
  Private Sub PreencheComboDatas()
    Me.Cursor = Cursors.WaitCursor

    Dim dt As New DataTable
    dt.Columns.Add("DataID", GetType(String))
    dt.Columns.Add("Data", GetType(String))
    dt.AcceptChanges()

    ' The "<Todas>" row carries an empty DataID, so choosing it passes an empty string to
    ' PodeImprimir.
    dt.Rows.Add("", "<Todas>")
    dt.AcceptChanges()

    ' A listaDatas of Nothing throws here, and an empty list leaves "<Todas>" as the only choice.
    For i As Integer = 0 To listaDatas.Count - 1
      ' Each date string serves as both stored value and displayed text.
      dt.Rows.Add(listaDatas(i), listaDatas(i))
      dt.AcceptChanges()
    Next

    Gui.FillCombo(Me.cmbDatas, dt, "Data", "DataID")
    Me.cmbDatas.SelectedIndex = 0

    Me.Cursor = Cursors.Default

  End Sub
  'Métodos Publicos
  '____________________________________________________________________________________________________
  Public Sub PopulateForm()
    Me.Cursor = Cursors.WaitCursor

    PreencheComboDatas()

    Me.Cursor = Cursors.Default
  End Sub

  'Eventos
  '____________________________________________________________________________________________________
  Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

    Dim data As String

    If cmbDatas.SelectedItem Is Nothing Then
      MyMsg.W("Não indicou a Data.", "Impressões")
      Exit Sub
    End If

    ' Both values are read into locals before Close and Dispose, so the callback gets them without
    ' touching the disposed form.
    data = CStr(cmbDatas.SelectedValue)
    Dim usarWord As Boolean = chkWord.Checked

    Me.Close()
    Me.Dispose()

    If PodeImprimir IsNot Nothing Then
      PodeImprimir(data, usarWord)
    End If


  End Sub

  Private Sub BtFechar_Click(sender As Object, e As EventArgs)

    Me.Dispose()
    Me.Close()
  End Sub

End Class
