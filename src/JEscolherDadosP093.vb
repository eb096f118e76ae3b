' A dialog where the user picks a start date, an end date and three check-box options. It checks
' the date range and passes the choices to a callback that the caller supplies. The caller sets
' the optional limits and the callback before the form is shown. PopulateForm can preset the start
' date, which stops Load from replacing both picker values. After a valid click the form calls
' Close and Dispose, and only then reads the pickers and check boxes to invoke the callback.
Imports Gizmox.WebGUI.Forms
Imports System.ComponentModel
Imports InovarMais.Core.Web

Public Class JEscolherDadosP093
    Inherits FormBase

    ''' <summary>
    ''' The callback gets the start date, the end date, and the chkComEmpresa, chkExcel and
    ''' chkNumHoras states, in that order. If it is Nothing, a valid click only closes the form.
    ''' </summary>
    Public PodeImprimir As Action(Of Date, Date, Boolean, Boolean, Boolean)

    Private _Data_Minima As Date
    Private _Data_Maxima As Date
    ''' <summary>
    ''' When this is False, the click handler ignores Data_Minima and Data_Maxima, but Load still
    ''' uses them to pick default values.
    ''' </summary>
    Private _validaIntervaloDatas As Boolean

    <Browsable(False)>
    Public Property Data_Minima() As Date
        Get
            Return _Data_Minima
        End Get
        Set(ByVal value As Date)
            _Data_Minima = value
        End Set
    End Property

    <Browsable(False)>
    Public Property Data_Maxima() As Date
        Get
            Return _Data_Maxima
        End Get
        Set(ByVal value As Date)
            _Data_Maxima = value
        End Set
    End Property

    <Browsable(False)>
    Public Property validaIntervaloDatas() As Boolean
        Get
            Return _validaIntervaloDatas
        End Get
        Set(ByVal value As Boolean)
            _validaIntervaloDatas = value
        End Set
    End Property

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

        ' This check runs whether or not validaIntervaloDatas is set, and it compares full
        ' date-time values.
        If Me.DTPDataInicio.Value > Me.DTPDataFim.Value Then
            MyMsg.W("A data de inicio não pode ser maior do que a data de fim.", "Validação de informação")
            Exit Sub
        End If

        If Me.validaIntervaloDatas Then
            ' The lower bounds compare full date-time values, while the upper bounds compare only
            ' the date parts. With Data_Maxima set to day 10 at 00:00, a picker at day 10 15:30
            ' still passes.
            If Me.DTPDataInicio.Value < Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            End If
            If Me.DTPDataInicio.Value.Date > Data_Maxima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            End If
            If Me.DTPDataFim.Value < Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            End If
            If Me.DTPDataFim.Value.Date > Data_Maxima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            End If
        End If
        Me.Close()
        Me.Dispose()
        If PodeImprimir IsNot Nothing Then
            PodeImprimir(Me.DTPDataInicio.Value, Me.DTPDataFim.Value, Me.chkComEmpresa.Checked, Me.chkExcel.Checked, Me.chkNumHoras.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Only whether this is empty is checked. PopulateForm fills it, and Load then leaves the
    ''' pickers alone.
    ''' </summary>
    Private _DataInicial As String = ""
    Private Sub EscolherIntervaloDatas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _DataInicial = "" Then
            ' The comparisons are inclusive and use today's date without the time of day; outside
            ' the limits both pickers get Data_Minima. If the limits were never set, both are
            ' Date.MinValue and both pickers get that value.
            If Date.Today >= Data_Minima And Date.Today <= Data_Maxima Then
                DTPDataInicio.Value = Date.Now
                DTPDataFim.Value = Date.Now
            Else
                DTPDataInicio.Value = Data_Minima
                DTPDataFim.Value = Data_Minima
            End If
        End If
    End Sub

    Sub PopulateForm(ByVal DataInicio As Date)
        DTPDataInicio.Value = DataInicio
        _DataInicial = DataInicio.ToShortDateString
        ' The end date is set to now without checking the limits. This must be called before Load,
        ' or Load has already set the defaults.
        DTPDataFim.Value = Date.Now
    End Sub

    Private Sub chkComEmpresa_CheckedChanged(sender As Object, e As EventArgs) Handles chkComEmpresa.CheckedChanged
        ' chkNumHoras only hides; its Checked state is still passed to the callback while it is
        ' hidden.
        chkNumHoras.Visible = chkComEmpresa.Checked
    End Sub
End Class
