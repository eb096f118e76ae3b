Imports System.ComponentModel
Imports InovarMais.Core.Web

Public Class JEscolherDadosP090
    Inherits FormBase

    ''' <summary>
    ''' Raised after the dates pass validation. It carries the start date, the end date and whether
    ''' the all-classes box is checked, and is raised only after the form has been closed and
    ''' disposed.
    ''' </summary>
    Public Event PodeImprimir As Action(Of Date, Date, Boolean)

    Private _Data_Minima As Date
    Private _Data_Maxima As Date
    ''' <summary>
    ''' Set only by PopulateForm. Together with the professional config flag, it turns on the range
    ''' check against Data_Minima and Data_Maxima.
    ''' </summary>
    Private _validaIntervaloDatas As Boolean

    <System.ComponentModel.Browsable(False)> _
    Public Property Data_Minima() As Date
        Get
            Return _Data_Minima
        End Get
        Set(value As Date)
            _Data_Minima = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Property Data_Maxima() As Date
        Get
            Return _Data_Maxima
        End Get
        Set(value As Date)
            _Data_Maxima = value
        End Set
    End Property

    ''' <summary>
    ''' Checks the chosen range and, on success, closes the form and raises PodeImprimir. Any failed
    ''' check shows a warning and returns without raising the event.
    ''' </summary>
    Private Sub BtGravar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtImprimir.Click

        If (Me.DTPDataInicio.Value) > Me.DTPDataFim.Value Then
            MyMsg.W("A data de inicio não pode ser maior do que a data de fim.", "Validação de informação")
            Return
        End If

        ' Or evaluates both sides, and either one being true requires both pickers to fall within
        ' Data_Minima to Data_Maxima, bounds included.
        If ApplicationHelper.GetFromApplication.Config_profissional.ConfigTotalFaltasPorAnoLectivo Or _validaIntervaloDatas Then
            ' Only the date part of each picker is compared, so a start at 15:00 on the minimum
            ' day still passes.
            If (Me.DTPDataInicio.Value.Date) < Me.Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Return
            End If

            If (Me.DTPDataInicio.Value.Date) > Me.Data_Maxima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Return
            End If

            If (Me.DTPDataFim.Value.Date) < Me.Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Return
            End If
            If (Me.DTPDataFim.Value.Date) > Me.Data_Maxima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Return
            End If


        End If

        Me.Close()
        Me.Dispose()

        RaiseEvent PodeImprimir(Me.DTPDataInicio.Value, Me.DTPDataFim.Value, Me.CkTodasTurmas.Checked)
    End Sub

    ''' <summary>
    ''' Filled only by PopulateForm, which lets Load tell whether the caller already supplied a
    ''' start date.
    ''' </summary>
    Dim _DataInicial As String = ""

    Private Sub EscolherIntervaloDatas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _DataInicial = "" Then
            ' Today is kept only when it lies strictly between the bounds. For example, if now is
            ' before Data_Minima, both pickers fall back to Data_Minima.
            If (DateTime.Now > Me.Data_Minima And DateTime.Now < Me.Data_Maxima) = True Then
                Me.DTPDataInicio.Value = DateTime.Now
                Me.DTPDataFim.Value = DateTime.Now
            Else
                Me.DTPDataInicio.Value = Me.Data_Minima
                Me.DTPDataFim.Value = Me.Data_Minima
            End If
        End If
    End Sub

    ''' <summary>
    ''' Must be called before the form loads, or Load overwrites the start date. The end date is
    ''' always reset to now.
    ''' </summary>
    Public Sub PopulateForm(ByVal dataInicio As Date, ByVal ValidaIntervaloDatas As Boolean)
        Me.DTPDataInicio.Value = dataInicio
        _DataInicial = dataInicio.ToShortDateString
        Me.DTPDataFim.Value = DateTime.Now
        _validaIntervaloDatas = ValidaIntervaloDatas
    End Sub

End Class
