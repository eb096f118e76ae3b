Imports Gizmox.WebGUI.Forms
Public Class JEscolherMesProfissional
    Inherits InovarMais.Core.Web.FormBase


    ''' <summary>
    ''' Called with month key, month text, recovered absences, minimum hours, all classes, Excel,
    ''' FCT summaries, by absence date, alphabetical order and FCT attendance, in that order.
    ''' </summary>
    Public PodeImprimir As Action(Of Integer, String, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)

    Private _DT_Meses As DataTable
    <System.ComponentModel.Browsable(False)>
    Public Property DT_Meses As DataTable
        Get
            Return _DT_Meses
        End Get
        Set(value As DataTable)
            _DT_Meses = value
        End Set
    End Property

    Private _MostraTipoRecuperacao As Boolean = False

    ''' <summary>
    ''' DT_Meses must be set first; it fills the month list from its "Mes" and "PK_Mes" columns.
    ''' </summary>
    Public Sub PopulateForm(MostraFaltas As Boolean, MostraValidarHoras As Boolean, MostraTodasTurmas As Boolean, MostraExcel As Boolean, MostraSumariosNormaisFCT As Boolean, MostraTipoRecuperacao As Boolean, MostraOrdenacaoAfabetica As Boolean)
        CkbFaltasRecuperadas.Visible = MostraFaltas
        chkNumHoras.Visible = MostraValidarHoras
        chkTodasTurmas.Visible = MostraTodasTurmas
        chkExcel.Visible = MostraExcel
        chkHorasFCTSumariosNormais.Visible = MostraSumariosNormaisFCT
        chkAssiduidadeFCT.Visible = MostraSumariosNormaisFCT

        chkOrdemAlfabetica.Visible = MostraOrdenacaoAfabetica

        ' A hidden FCT attendance box is left unchecked, so the caller then gets False for it.
        If MostraSumariosNormaisFCT Then
            chkAssiduidadeFCT.Checked = True
        Else
            chkAssiduidadeFCT.Checked = False
        End If

        _MostraTipoRecuperacao = MostraTipoRecuperacao

        If _MostraTipoRecuperacao Then
            ' From school year 2019 on, recovery defaults to the absence date; earlier years
            ' default to the measure date.
            If SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro >= 2019 Then
                chkRecupPelaDataFalta.Checked = True
            Else
                chkRecupPelaDataMedida.Checked = True
            End If
        End If


        Gui.FillCombo(cmbNomeMes, DT_Meses, "Mes", "PK_Mes")
        ' No month starts selected, so the user must choose one before printing.
        cmbNomeMes.SelectedItem = Nothing
    End Sub

    Private Sub BtGravar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click
        If cmbNomeMes.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou o mês.", "Mês para impressão")
            cmbNomeMes.Focus()
           Exit Sub
        End If

        If Not PodeImprimir Is Nothing Then
            PodeImprimir(cmbNomeMes.SelectedValue, cmbNomeMes.GetItemText(cmbNomeMes.SelectedItem), CkbFaltasRecuperadas.Checked, chkNumHoras.Checked, chkTodasTurmas.Checked, chkExcel.Checked, chkHorasFCTSumariosNormais.Checked, chkRecupPelaDataFalta.Checked, chkOrdemAlfabetica.Checked, chkAssiduidadeFCT.Checked)
        End If

        ' The handler is removed so closing does not run a second Dispose.
        RemoveHandler FormClosing, AddressOf Me.JEscolherMes_FormClosing
        Me.Close()
        Me.Dispose()

    End Sub

    Private Sub JEscolherMes_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Checking one date box clears the other, but unchecking one never checks the other, so both
    ''' can be False.
    ''' </summary>
    Private Sub chkRecupPelaDataFalta_CheckedChanged(sender As Object, e As EventArgs) Handles chkRecupPelaDataFalta.CheckedChanged
        If chkRecupPelaDataFalta.Checked Then
            chkRecupPelaDataMedida.Checked = False
        End If
    End Sub

    Private Sub chkRecupPelaDataMedida_CheckedChanged(sender As Object, e As EventArgs) Handles chkRecupPelaDataMedida.CheckedChanged
        If chkRecupPelaDataMedida.Checked Then
            chkRecupPelaDataFalta.Checked = False
        End If
    End Sub

    Private Sub CkbFaltasRecuperadas_CheckedChanged(sender As Object, e As EventArgs) Handles CkbFaltasRecuperadas.CheckedChanged
        pnlTipoRecuperacao.Visible = (CkbFaltasRecuperadas.Checked AndAlso _MostraTipoRecuperacao)
    End Sub
End Class
