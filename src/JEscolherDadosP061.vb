' A dialog that collects a set of months and several printing options, then passes them to a
' caller-supplied callback. The caller sets DT_Meses before calling PopulateForm, which binds the
' month list to it and shows or hides each option. The print button splits the checked months into
' two collections, validates them, closes and disposes the form, and then invokes PodeImprimir.
' The two recovery-date checkboxes exclude each other, and the recovery-type panel depends on a
' flag that PopulateForm stores.
Imports InovarMais.Core.Web
Imports InovarMais.Core
Imports Gizmox.WebGUI.Forms

Public Class JEscolherDadosP061
    Inherits FormBase

    ''' <summary>
    ''' Receives, in order: the positive month keys with their names, eight checkbox states, and the
    ''' negated non-positive keys.
    ''' </summary>
    Public PodeImprimir As Action(Of Dictionary(Of Integer, String), Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, List(Of Integer))
    Private _DT_Meses As DataTable
    ''' <summary>
    ''' Kept so the CheckedChanged handler of CkbFaltasRecuperadas can use it after PopulateForm
    ''' returns.
    ''' </summary>
    Private _MostraTipoRecuperacao As Boolean = False

    <System.ComponentModel.Browsable(False)>
    Public Property DT_Meses As DataTable
        Get
            Return _DT_Meses
        End Get
        Set(value As DataTable)
            _DT_Meses = value
        End Set
    End Property

    Sub PopulateForm(MostraFaltas As Boolean, MostraValidarHoras As Boolean, MostraTodasTurmas As Boolean, MostraExcel As Boolean, MostraSumariosNormaisFCT As Boolean, _
                    MostraTipoRecuperacao As Boolean, MostraOrdenacaoAfabetica As Boolean)

        CkbFaltasRecuperadas.Visible = MostraFaltas
        chkNumHoras.Visible = MostraValidarHoras
        chkTodasTurmas.Visible = MostraTodasTurmas
        chkExcel.Visible = MostraExcel
        chkHorasFCTSumariosNormais.Visible = MostraSumariosNormaisFCT
        chkAssiduidadeFCT.Visible = MostraSumariosNormaisFCT
        chkOrdemAlfabetica.Visible = MostraOrdenacaoAfabetica

        If MostraSumariosNormaisFCT Then
            chkAssiduidadeFCT.Checked = True
        Else
            chkAssiduidadeFCT.Checked = False
        End If

        _MostraTipoRecuperacao = MostraTipoRecuperacao
        If _MostraTipoRecuperacao Then
            'O requerido pelo 2653_2019_DGE aplica-se a partir do ano lectivo 2019/2020 ...inclusive.
            If SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro >= 2019 Then
                ' Setting Checked here raises the matching CheckedChanged handler, which clears
                ' the other recovery-date box.
                chkRecupPelaDataFalta.Checked = True
            Else
                chkRecupPelaDataMedida.Checked = True
            End If
        End If

        ' DT_Meses must already be set, because a null table makes DefaultView throw here.
        chkMeses.DataSource = DT_Meses.DefaultView
        chkMeses.DisplayMember = "Mes"
        chkMeses.ValueMember = "PK_Mes"
    End Sub

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

        Dim res As New Dictionary(Of Integer, String)
        Dim lista_meses_escolas As New List(Of Integer)
        ' A checked key of 3 is added to res as 3 with its name. A checked key of -5 is added to
        ' lista_meses_escolas as 5, and a key of 0 is added as 0. A repeated positive key would
        ' make Dictionary.Add throw.
        For i = 0 To chkMeses.Items.Count - 1

            If chkMeses.GetItemChecked(i) Then
                Dim item = DirectCast((chkMeses.Items(i)), DataRowView)
                Dim value As Integer = CInt(item("PK_Mes"))
                Dim text As String = CStr(item("Mes"))
                If value > 0 Then
                    res.Add(value, text)
                Else
                    lista_meses_escolas.Add(-1 * value)
                End If
            End If

        Next i

        If (res.Count = 0 AndAlso lista_meses_escolas.Count = 0) Then
            MyMsg.W("Não indicou o mês.", "Mês para impressão")
            Exit Sub
        End If

        ' The eight-item limit applies only to the negated keys, not to the entries in res.
        If lista_meses_escolas.Count > 8 Then
            MyMsg.W("Não pode escolher um intervalo com mais do que 8 meses.", "Mês para impressões")
            Exit Sub
        End If

        'Manter por um bug, senão circulavam por este evento sem parar
        RemoveHandler Me.FormClosing, AddressOf JEscolherMes_FormClosing
        Me.Close()
        Me.Dispose()

        ' The callback runs only after the form has closed. res may be empty when only
        ' non-positive keys were checked.
        If Me.PodeImprimir IsNot Nothing Then
            Me.PodeImprimir(res, CkbFaltasRecuperadas.Checked, chkNumHoras.Checked, chkTodasTurmas.Checked, chkExcel.Checked, chkHorasFCTSumariosNormais.Checked, _
                            chkRecupPelaDataFalta.Checked, chkOrdemAlfabetica.Checked, chkAssiduidadeFCT.Checked, lista_meses_escolas)
        End If

    End Sub

    ''' <summary>
    ''' Disposes the form when it is closed by any path other than the print button, which detaches
    ''' this handler first.
    ''' </summary>
    Private Sub JEscolherMes_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub chkRecupPelaDataFalta_CheckedChanged(sender As Object, e As EventArgs) Handles chkRecupPelaDataFalta.CheckedChanged
        ' Only clears the other box. Unchecking this one does not check the other, so both can end
        ' up unchecked.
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
        ' The panel appears only when recovered absences are ticked and PopulateForm was given
        ' MostraTipoRecuperacao = True.
        Me.pnlTipoRecuperacao.Visible = Me.CkbFaltasRecuperadas.Checked AndAlso _MostraTipoRecuperacao
    End Sub

End Class
