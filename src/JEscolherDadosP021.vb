' Lets the user choose a date range and report options, then passes them to a print callback.
' Clicking print first checks that the start is not after the end. If the professional
' configuration's per-school-year absence setting or validaIntervaloDatas is on, it also checks
' that both dates fall within Data_Minima and Data_Maxima. It then closes the form and invokes
' PodeImprimir. Load reads Data_Minima, Data_Maxima and the PopulateForm marker, so callers set
' these before showing the form.
Imports System.ComponentModel
Imports InovarMais.Core.Web

Public Class JEscolherDadosP021
    Inherits FormBase

    ''' <summary>
    ''' Receives, in order: start, end, chkFaltasRecup, chkTodos, CkWord, chkDisciplinasApoio,
    ''' chkSeparaModulos, chkActividades and chkFaltasJustificadas; if it is unset, clicking print
    ''' only closes the form.
    ''' </summary>
    Public PodeImprimir As Action(Of DateTime, DateTime, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)
    Private _Data_Minima As DateTime
    Private _Data_Maxima As DateTime
    Private _validaIntervaloDatas As Boolean
    ''' <summary>
    ''' Stays empty until PopulateForm runs; once it is non-empty, Load keeps the dates PopulateForm
    ''' set instead of replacing them with defaults.
    ''' </summary>
    Private _DataInicial As String = ""
    <Browsable(False)> _
    Public Property Data_Minima() As DateTime
        Get
            Return Me._Data_Minima
        End Get
        Set(value As DateTime)
            Me._Data_Minima = value
        End Set
    End Property
    <Browsable(False)> _
    Public Property Data_Maxima() As DateTime
        Get
            Return Me._Data_Maxima
        End Get
        Set(value As DateTime)
            Me._Data_Maxima = value
        End Set
    End Property
    <Browsable(False)> _
    Public Property validaIntervaloDatas() As Boolean
        Get
            Return _validaIntervaloDatas
        End Get
        Set(value As Boolean)
            _validaIntervaloDatas = value
        End Set
    End Property

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

        If Me.DTPDataInicio.Value > Me.DTPDataFim.Value Then
            MyMsg.W("A data de inicio não pode ser maior do que a data de fim.", "Validação de informação")
            Return
        End If

        ' Either flag enables the range check; when both are off, any ordered pair of dates is
        ' accepted.
        If (ApplicationHelper.GetFromApplication().Config_profissional.ConfigTotalFaltasPorAnoLectivo Or validaIntervaloDatas) Then
            ' Lower bounds compare full date-time values, but upper bounds compare only dates, so
            ' any time on Data_Maxima's day passes; e.g. 17:00 on that day is accepted even if
            ' Data_Maxima holds midnight.
            If Me.DTPDataInicio.Value < Me.Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Me.Data_Minima & "' e '" & Me.Data_Maxima & "'.", "Validação de informação")
                Return
            End If
            If Me.DTPDataInicio.Value.Date > Me.Data_Maxima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Me.Data_Minima & "' e '" & Me.Data_Maxima & "'.", "Validação de informação")
                Return
            End If
            If Me.DTPDataFim.Value < Me.Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Me.Data_Minima & "' e '" & Me.Data_Maxima & "'.", "Validação de informação")
                Return
            End If
            If Me.DTPDataFim.Value.Date > Me.Data_Maxima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Me.Data_Minima & "' e '" & Me.Data_Maxima & "'.", "Validação de informação")
                Return
            End If
        End If

        ' The form closes before the callback runs, so the report work happens with the chooser no
        ' longer shown.
        Me.Dispose()
        Me.Close()

        PodeImprimir?.Invoke(DTPDataInicio.Value, DTPDataFim.Value, chkFaltasRecup.Checked, chkTodos.Checked, CkWord.Checked, chkDisciplinasApoio.Checked, chkSeparaModulos.Checked, chkActividades.Checked, chkFaltasJustificadas.Checked)
    End Sub

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub EscolherIntervaloDatas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _DataInicial = "" Then
            ' Both bounds are strict, so today is the default only when it lies inside the range;
            ' otherwise both pickers start at Data_Minima.
            If Me.Data_Minima < DateTime.Now And Me.Data_Maxima > DateTime.Now Then
                Me.DTPDataInicio.Value = DateTime.Now
                Me.DTPDataFim.Value = DateTime.Now
            Else
                Me.DTPDataInicio.Value = Me.Data_Minima
                Me.DTPDataFim.Value = Me.Data_Minima
            End If
        End If
    End Sub

    Public Sub PopulateForm(DataInicio As DateTime, MostraOpcaoTodosAlunos As Boolean)
        DTPDataInicio.Value = DataInicio
        _DataInicial = DataInicio.ToShortDateString
        ' The end date always defaults to now, whatever start is given.
        DTPDataFim.Value = DateTime.Now
        chkTodos.Visible = MostraOpcaoTodosAlunos
    End Sub

    Private Sub chkSeparaModulos_CheckedChanged(sender As Object, e As EventArgs) Handles chkSeparaModulos.CheckedChanged
        ' Selecting module separation clears these three options, and each of their handlers
        ' clears it in turn, so the two never stay checked together; unchecking does not re-enter
        ' either handler's branch.
        If chkSeparaModulos.Checked = True Then
            chkFaltasRecup.Checked = False
            chkDisciplinasApoio.Checked = False
            chkActividades.Checked = False
        End If
    End Sub

    Private Sub chkDisciplinasApoio_CheckedChanged(sender As Object, e As EventArgs) Handles chkDisciplinasApoio.CheckedChanged
        If chkDisciplinasApoio.Checked = True Then
            chkSeparaModulos.Checked = False
        End If
    End Sub

    Private Sub chkFaltasRecup_CheckedChanged(sender As Object, e As EventArgs) Handles chkFaltasRecup.CheckedChanged
        If chkFaltasRecup.Checked = True Then
            chkSeparaModulos.Checked = False
        End If
    End Sub

    Private Sub chkActividades_CheckedChanged(sender As Object, e As EventArgs) Handles chkActividades.CheckedChanged
        If chkActividades.Checked = True Then
            chkSeparaModulos.Checked = False
        End If
    End Sub


End Class
