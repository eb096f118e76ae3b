' Lets the user pick a start and end date plus three checkbox options, then hands them to whoever
' listens for PodeImprimir. PopulateForm is meant to run before the form loads, because it marks
' the start date as supplied; otherwise Load picks defaults from Data_Minima and Data_Maxima. A
' click on BtImprimir validates the range, closes and disposes the form, and only then raises the
' event; any other way of closing raises nothing.
Imports InovarMais.Core

Public Class JEscolherDadosP006
	
	''' <summary>
	''' Arguments in order: start date, end date, then the checked states of CkTodasTurmas, chkNif
	''' and chkFCT.
	''' </summary>
	Public Event PodeImprimir As Action(Of DateTime, DateTime, Boolean, Boolean, Boolean)

    <System.ComponentModel.Browsable(False)> _
    Property Data_Minima As DateTime

    <System.ComponentModel.Browsable(False)> _
    Property Data_Maxima As DateTime


    <System.ComponentModel.Browsable(False)> _
    Property validaIntervaloDatas As Boolean

    Private Sub BtGravar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click

        '.Validação...
        If DTPDataInicio.Value > DTPDataFim.Value Then
            MyMsg.W("A data de início não pode ser maior do que a data de fim.", "Validação de informação")
            Exit Sub
        End If
        ' Bounds are enforced when either the configuration flag or validaIntervaloDatas is true;
        ' all four checks are inclusive.
        If ApplicationHelper.GetFromApplication().Config_profissional.ConfigTotalFaltasPorAnoLectivo Or validaIntervaloDatas Then
            If DTPDataInicio.Value.Date < Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            End If
            If DTPDataInicio.Value.Date > Data_Maxima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            End If
            If DTPDataFim.Value.Date < Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            End If
            If DTPDataFim.Value.Date > Data_Maxima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            End If
        End If


        ' Unhooked so Close does not run the closing handler; Dispose is then called here
        ' directly.
        RemoveHandler FormClosing, AddressOf EscolherDadosP006_FormClosing
        Me.Close()
        Me.Dispose()
        RaiseEvent PodeImprimir(DTPDataInicio.Value, DTPDataFim.Value, CkTodasTurmas.Checked, chkNif.Checked, chkFCT.Checked)
    End Sub

    ''' <summary>
    ''' Runs for closes not started by BtImprimir, so PodeImprimir is never raised on that path.
    ''' </summary>
    Private Sub EscolherDadosP006_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Dispose()

    End Sub

    Private Sub EscolherIntervaloDatas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _DataInicial = "" Then
            ' Today's date is compared inclusively with both bounds; outside them,
            ' both pickers get Data_Minima.
            If Date.Today >= Data_Minima And Date.Today <= Data_Maxima Then
                DTPDataInicio.Value = Date.Now
                DTPDataFim.Value = Date.Now
            Else
                DTPDataInicio.Value = Data_Minima
                DTPDataFim.Value = Data_Minima
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stays empty until PopulateForm runs; Load treats empty as "no start date supplied".
    ''' </summary>
    Private _DataInicial As String = ""
    ''' <summary>
    ''' The end picker always starts at the current date and time here.
    ''' </summary>
    Public Sub PopulateForm(ByVal DataInicio As Date, ByVal TituloCheckBox As String, ByVal MostraOpcaoNIF As Boolean, ByVal MostraOpcaoFCT As Boolean)
        DTPDataInicio.Value = DataInicio
        _DataInicial = DataInicio.ToShortDateString
        DTPDataFim.Value = Date.Now
        CkTodasTurmas.Text = TituloCheckBox
        chkNif.Visible = MostraOpcaoNIF
        chkFCT.Visible = MostraOpcaoFCT
    End Sub

End Class
