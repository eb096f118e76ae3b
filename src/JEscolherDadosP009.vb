' Lets the user pick a date range and several report options, then hands them to a caller-supplied
' callback. The caller sets PodeImprimir, Data_Minima, Data_Maxima and optionally
' validaIntervaloDatas, and can call PopulateForm, before the form loads. On load, the pickers are
' seeded inside those bounds and a recovery-mode default is chosen from the session's school year.
' When print is clicked, the range is checked against the order of its ends and, when required,
' against the bounds. The form is then disposed and closed before the callback runs.
Imports InovarMais.Core.Web

Public Class JEscolherDadosP009
    Inherits FormBase

    ''' <summary>
    ''' Receives start, end, recovered-absences, Excel, all-classes, FCT-hours-in-normal-summaries,
    ''' recovery-by-absence-date and include-FCT, in that order, matching the call in
    ''' BtImprimir_Click.
    ''' </summary>
    Public PodeImprimir As Action(Of Date, Date, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)

    <System.ComponentModel.Browsable(False)>
    Property Data_Minima As Date
    <System.ComponentModel.Browsable(False)>
    Property Data_Maxima As Date

    ''' <summary>
    ''' When True, the bounds check in BtImprimir_Click applies even if the configuration does not
    ''' request year totals.
    ''' </summary>
    Private _validaIntervaloDatas As Boolean
    <System.ComponentModel.Browsable(False)>
    Property validaIntervaloDatas As Boolean
        Get
            Return _validaIntervaloDatas
        End Get
        Set(ByVal value As Boolean)
            _validaIntervaloDatas = value
        End Set
    End Property

    Private Sub BtImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click

        'Verificar se o intervalo de datas está bem colocado
        If DTPDataInicio.Value > DTPDataFim.Value Then
            MyMsg.W("A data de início não pode ser maior do que a data de fim.", "Validação de informação")
            Exit Sub
        End If

        Dim app = ApplicationHelper.GetFromApplication()
        'Se utiliza totais do ano lectivo, não deixa escolher data fora do ano lectivo
        If app.Config_profissional.ConfigTotalFaltasPorAnoLectivo Or validaIntervaloDatas Then
            ' The minimum is compared including time of day, while the maximum is compared by date
            ' only. A picker set to the afternoon of Data_Maxima's day still passes.
            If DTPDataInicio.Value < Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            End If
            If DTPDataInicio.Value.Date > Data_Maxima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            End If
            If DTPDataFim.Value < Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            End If
            If DTPDataFim.Value.Date > Data_Maxima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            End If
        End If

        ' The form is disposed and closed before the callback runs, so the dialog is gone by the
        ' time printing starts.
        MyBase.Dispose()
        MyBase.Close()

        If PodeImprimir IsNot Nothing Then
            PodeImprimir(DTPDataInicio.Value, DTPDataFim.Value, chkFaltasRecuperadas.Checked, chkExcel.Checked, chkTodasTurmas.Checked, chkHorasFCTSumariosNormais.Checked, chkRecupPelaDataFalta.Checked, chkIncluirFCT.Checked)
        End If

    End Sub

    ''' <summary>
    ''' Only controls whether the all-classes checkbox is visible; its checked state is still passed
    ''' to the callback either way.
    ''' </summary>
    Sub PopulateForm(ByVal MostraOpcaoTurmas As Boolean)
        chkTodasTurmas.Visible = MostraOpcaoTurmas
    End Sub

    Private Sub BtFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MyBase.Dispose()
        MyBase.Close()
    End Sub

    Private Sub EscolherIntervaloDatas_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' School years from 2019 onward default to recovery by absence date; earlier years default
        ' to recovery by measure date.
        If SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro >= 2019 Then
            chkRecupPelaDataFalta.Checked = True
        Else
            chkRecupPelaDataMedida.Checked = True
        End If

        ' Only while _DataInicial is empty are the pickers overwritten.
        If _DataInicial = "" Then
            ' Today's date is compared inclusively with both bounds; outside them, both pickers
            ' fall back to Data_Minima.
            If Date.Today >= Data_Minima And Date.Today <= Data_Maxima Then
                DTPDataInicio.Value = Date.Now
                DTPDataFim.Value = Date.Now
            Else
                DTPDataInicio.Value = Data_Minima
                DTPDataFim.Value = Data_Minima
            End If
        End If


    End Sub

    Private _DataInicial As String = ""

    ''' <summary>
    ''' These two handlers act only when their box becomes checked. Clearing the other box fires its
    ''' handler without effect, so there is no loop.
    ''' </summary>
    Private Sub chkRecupPelaDataFalta_CheckedChanged(sender As Object, e As EventArgs) Handles chkRecupPelaDataFalta.CheckedChanged
        If chkRecupPelaDataFalta.Checked = True Then chkRecupPelaDataMedida.Checked = False
    End Sub

    Private Sub chkRecupPelaDataMedida_CheckedChanged(sender As Object, e As EventArgs) Handles chkRecupPelaDataMedida.CheckedChanged
        If chkRecupPelaDataMedida.Checked = True Then chkRecupPelaDataFalta.Checked = False
    End Sub

    Private Sub CkbFaltasRecuperadas_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkFaltasRecuperadas.CheckedChanged
        pnlTipoRecuperacao.Visible = chkFaltasRecuperadas.Checked
    End Sub

    Private Sub chkIncluirFCT_CheckedChanged(sender As Object, e As EventArgs) Handles chkIncluirFCT.CheckedChanged
        pnlFCT.Visible = chkIncluirFCT.Checked
        ' Clearing the sub-option when FCT is excluded means the callback never receives True for
        ' it while its panel is hidden.
        If chkIncluirFCT.Checked = False Then
            chkHorasFCTSumariosNormais.Checked = False
        End If

    End Sub
End Class
