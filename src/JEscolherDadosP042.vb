' Collects a date range and report options in a dialog and hands them to the caller through the
' PodeImprimir callback. The caller sets Data_Minima, Data_Maxima and validaIntervaloDatas and may
' call PopulateForm; Load then picks default dates and a recovery mode. On print, the inputs are
' validated, the form is closed and disposed, and the callback receives twelve values.
Imports System.ComponentModel
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques.AssiduidadeAluno

Public Class JEscolherDadosP042

    ''' <summary>
    ''' Data_Minima and Data_Maxima bound the range check on print, and Data_Minima is also the
    ''' default date when today falls outside the range. Browsable(False) hides these from the
    ''' designer property grid.
    ''' </summary>
    <Browsable(False)> Public Property Data_Minima As Date
    <Browsable(False)> Public Property Data_Maxima As Date
    <Browsable(False)> Public Property validaIntervaloDatas As Boolean

    ''' <summary>
    ''' Arguments arrive in this order: start, end, recovered absences, hours, minimum absences, all
    ''' classes, normal-summary FCT hours, recover by absence date, alphabetical order, Excel, FCT
    ''' attendance, Saturday.
    ''' </summary>
    Public PodeImprimir As Action(Of Date, Date, Boolean, Boolean, Integer, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)

    Private _DataInicial As String = ""

    Public Sub PopulateForm(MostrBotaoTodasTurmas As Boolean)
        chkTodasTurmas.Visible = MostrBotaoTodasTurmas
    End Sub
    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        ' Equal start and end dates are accepted.
        If DTPDataInicio.Value > DTPDataFim.Value Then
            MyMsg.W("A data de início não pode ser maior do que a data de fim.",
                           "Validação de informação")
            Exit Sub
        End If

        ' The lower bound compares full date-time values, while the upper bound compares dates
        ' only. So an end at 23:00 on Data_Maxima's day still passes.
        If ApplicationHelper.GetFromApplication.Config_profissional.ConfigTotalFaltasPorAnoLectivo Or validaIntervaloDatas Then
            If CDate(DTPDataInicio.Value) < CDate(Data_Minima) Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.",
                           "Validação de informação")
                Exit Sub
            End If

            If CDate(DTPDataInicio.Value).Date > CDate(Data_Maxima).Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.",
                           "Validação de informação")
                Exit Sub
            End If

            If CDate(DTPDataFim.Value) < CDate(Data_Minima) Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.",
                           "Validação de informação")
                Exit Sub
            End If

            If CDate(DTPDataFim.Value).Date > CDate(Data_Maxima).Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.",
                           "Validação de informação")
                Exit Sub
            End If

        End If

        Dim NMinFaltas As Integer = 0

        ' When the box is unchecked, the minimum stays 0.
        If chkMinimoFaltas.Checked Then
            If Not IsNumeric(txtFaltas.Text) Then
                MyMsg.W("O número de faltas é inválido.",
                            "Validação de informação")
                txtFaltas.Focus()
                Exit Sub
            Else
                ' IsNumeric has already rejected non-numeric text, so this implicit
                ' string-to-Integer conversion receives a number.
                NMinFaltas = txtFaltas.Text
            End If
        End If

        ' The handler is detached first so that Close does not trigger the handler's Dispose;
        ' disposal is then done explicitly below.
        RemoveHandler FormClosing, AddressOf JEscolherDadosP042_FormClosing

        Close()
        Dispose()

        ' With no callback assigned, the null-conditional call does nothing.
        PodeImprimir?.Invoke(DTPDataInicio.Value, DTPDataFim.Value, chkFaltasRecuperadas.Checked, chkNumHoras.Checked, NMinFaltas, chkTodasTurmas.Checked, chkHorasFCTSumariosNormais.Checked, chkRecupPelaDataFalta.Checked, chkOrdemAlfabetica.Checked, chkExcel.Checked, chkAssiduidadeFCT.Checked, chkSabado.Checked)
    End Sub

    ''' <summary>
    ''' Closing the dialog any other way disposes it without calling PodeImprimir.
    ''' </summary>
    Private Sub JEscolherDadosP042_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub
    Private Sub EscolherIntervaloDatas_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' For school years 2019 and later, recovery defaults to the absence date; earlier years
        ' default to the measure date.
        If SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro >= 2019 Then
            chkRecupPelaDataFalta.Checked = True
        Else
            chkRecupPelaDataMedida.Checked = True
        End If

        If _DataInicial = "" Then
            ' Both comparisons are inclusive and use today's date without the time of day;
            ' outside the range both pickers start at Data_Minima.
            If Date.Today >= Data_Minima And Date.Today <= Data_Maxima Then
                DTPDataInicio.Value = Date.Now

                DTPDataFim.Value = Date.Now
            Else
                DTPDataInicio.Value = Data_Minima
                DTPDataFim.Value = Data_Minima
            End If
        End If
    End Sub
    Private Sub chkMinimoFaltas_CheckedChanged(sender As Object, e As EventArgs) Handles chkMinimoFaltas.CheckedChanged
        pnlFaltas.Visible = chkMinimoFaltas.Checked
    End Sub
    ''' <summary>
    ''' This handler and the next keep the two recovery options mutually exclusive, although both
    ''' can still end up unchecked.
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

    Private Sub CkbFaltasRecuperadas_CheckedChanged(sender As Object, e As EventArgs) Handles chkFaltasRecuperadas.CheckedChanged
        ' The recovery-type choice is shown only while recovered absences are included.
        pnlTipoRecuperacao.Visible = chkFaltasRecuperadas.Checked
    End Sub
End Class
