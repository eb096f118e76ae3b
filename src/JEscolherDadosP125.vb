' Lets the user pick a month, an output format and options for a print, then passes these choices
' to the caller's Imprime callback and closes. PopulateForm must run first so the month combo has
' entries.
Imports InovarMais.Core.Shared

Public Class JEscolherDadosP125
  Inherits InovarMais.Core.Web.FormBase

  Public Sub PopulateForm()

    FillMes()

  End Sub
  Private Sub FillMes()

    Dim oDAL As InovarProfissionalDAL.DAL.UtilService
    oDAL = New InovarProfissionalDAL.DAL.UtilService()

    Gui.FillCombo(cmbNomeMes, oDAL.DaTabelaMesesLectivos, "Mes", "PK_Mes")
    ' Selects the entry whose PK_Mes equals the current month number, e.g. 3 in March.
    cmbNomeMes.SelectedValue = DateTime.Now.Month
  End Sub
  Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

    If cmbNomeMes.SelectedItem Is Nothing Then
      MyMsg.W("Não indicou o mês.", "Mês para impressão")
      cmbNomeMes.Focus()
      Return
    End If

    Dim downloadType As DownloadContentType

    ' Pdf is the fallback when neither Excel nor Doc is checked.
    If rbtExcel.Checked Then
      downloadType = DownloadContentType.Excel
    ElseIf rbtDoc.Checked Then
      downloadType = DownloadContentType.Doc
    Else
      downloadType = DownloadContentType.Pdf
    End If

    ' With no callback assigned, the form just closes without printing.
    If Imprime IsNot Nothing Then
      Imprime(CInt(cmbNomeMes.SelectedValue), downloadType, rbtInicioAnoLetivo.Checked, txtNotas.Text)
    End If

    Me.Close()
    Me.Dispose()

  End Sub

  Private Sub EscolherDadosP056_FormClosing(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing

    Me.Dispose()

  End Sub

  ''' <summary>
  ''' Arguments arrive in this order: PK_Mes of the chosen month, format, rbtInicioAnoLetivo state,
  ''' notes text.
  ''' </summary>
  Public Imprime As Action(Of Integer, DownloadContentType, Boolean, String)

End Class
