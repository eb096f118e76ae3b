' A dialog for picking a date range and report options, which checks the range and passes the
' chosen values to delegates set by the caller. Before showing it, the caller sets the bounds, the
' validation flag, MostraOpcaoWord and the delegates, and may call PopulateForm. Load fills in
' default dates unless PopulateForm ran first. On confirm the range is checked, the form closes
' without its closing handler, one delegate is run, and the form disposes itself.
Imports System.ComponentModel
Imports InovarMais.Core

Public Class JEscolherIntervaloDatasTurmaProfissional
    ''' <summary>
    ''' Arguments in order: start, end, all classes, FCT, print date, process order, include
    ''' start/end hour. Runs only when MostraOpcaoWord is False.
    ''' </summary>
    Public PodeImprimir As Action(Of Date, Date, Boolean, Boolean, Boolean, Boolean, Boolean)
    ''' <summary>
    ''' Arguments in order: start, end, the CkWord state, all classes, FCT, include start/end hour.
    ''' Runs only when MostraOpcaoWord is True.
    ''' </summary>
    Public GerarWord As Action(Of Date, Date, Boolean, Boolean, Boolean, Boolean)

    Private _Data_Minima As Date
    <Browsable(False)>
    Public Property Data_Minima() As Date
        Get
            Return _Data_Minima
        End Get
        Set(ByVal value As Date)
            _Data_Minima = value
        End Set
    End Property


    Private _Data_Maxima As Date
    <Browsable(False)>
    Public Property Data_Maxima() As Date
        Get
            Return _Data_Maxima
        End Get
        Set(ByVal value As Date)
            _Data_Maxima = value
        End Set
    End Property

    ''' <summary>
    ''' When True, the bounds check runs even if the configuration flag is off.
    ''' </summary>
    Private _validaIntervaloDatas As Boolean
    <Browsable(False)>
    Public Property validaIntervaloDatas() As Boolean
        Get
            Return _validaIntervaloDatas
        End Get
        Set(ByVal value As Boolean)
            _validaIntervaloDatas = value
        End Set
    End Property
    ''' <summary>
    ''' Stays empty until PopulateForm runs, and Load reads it as a flag.
    ''' </summary>
    Dim _DataInicial As String = ""
    ''' <summary>
    ''' Controls both whether CkWord is shown and which delegate the confirm button runs.
    ''' </summary>
    Private _MostraOpcaoWord As Boolean
    <Browsable(False)>
    Public Property MostraOpcaoWord() As Boolean
        Get
            Return _MostraOpcaoWord
        End Get
        Set(ByVal value As Boolean)
            _MostraOpcaoWord = value
        End Set
    End Property
    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        ' Full date-time values are compared here, so the time of day counts when both dates fall
        ' on the same day.
        If DTPDataInicio.Value > DTPDataFim.Value Then
            MyMsg.W("A data de início não pode ser maior do que a data de fim.", "Validação de informação")
            Exit Sub
        End If

        ' Or evaluates both sides. The bounds are inclusive and Data_Maxima is compared by the day, so
        ' an end value carrying today's time passes on Data_Maxima's day.
        If ApplicationHelper.GetFromApplication.Config_profissional.ConfigTotalFaltasPorAnoLectivo Or (validaIntervaloDatas) Then
            ' The lower bound is compared with the time of day included, unlike the day-only
            ' checks against Data_Maxima.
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

        ' Removing the handler stops Close from disposing the form through FormClosing before the
        ' picker and checkbox values below are read. Dispose is called explicitly afterwards.
        RemoveHandler FormClosing, AddressOf JEscolherIntervaloDatasTurmaProfissional_FormClosing
        Close()

        If (MostraOpcaoWord) Then
            If (CkWord.Checked) Then
                If GerarWord IsNot Nothing Then GerarWord.Invoke(DTPDataInicio.Value, DTPDataFim.Value, True, chkTodasTurmas.Checked, chkFCT.Checked, chkIncluirHoraInicioFim.Checked)
            Else
                If GerarWord IsNot Nothing Then GerarWord.Invoke(DTPDataInicio.Value, DTPDataFim.Value, False, chkTodasTurmas.Checked, chkFCT.Checked, chkIncluirHoraInicioFim.Checked)
            End If
        Else
            If PodeImprimir IsNot Nothing Then PodeImprimir.Invoke(DTPDataInicio.Value, DTPDataFim.Value, chkTodasTurmas.Checked, chkFCT.Checked, chkDataImpressao.Checked, chkOrdemProcesso.Checked, chkIncluirHoraInicioFim.Checked)
        End If
        Dispose()

    End Sub

    ''' <summary>
    ''' Any other way of closing the form disposes it without running either delegate.
    ''' </summary>
    Private Sub JEscolherIntervaloDatasTurmaProfissional_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dispose()
    End Sub

    Private Sub EscolherIntervaloDatas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CkWord.Visible = MostraOpcaoWord

        ' _DataInicial is set only by PopulateForm, so dates supplied there before Load are kept.
        ' Today's date is compared inclusively with both bounds; outside them, both pickers fall
        ' back to Data_Minima. The same happens when the bounds are unset.
        If _DataInicial = "" Then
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
    ''' When IsTempo is False, the hour option is checked but hidden, so True is passed on for it.
    ''' When IsTempo is True, it is shown unchecked.
    ''' </summary>
    Public Sub PopulateForm(DataInicio As Date, MostraOpcaoTurmas As Boolean, MostraDataImpressao As Boolean, MostraOpcaoOrdemAlunos As Boolean, IsTempo As Boolean)
        DTPDataInicio.Value = DataInicio
        _DataInicial = DataInicio.ToShortDateString
        ' Load keeps this end date because _DataInicial is no longer empty.
        DTPDataFim.Value = Date.Now
        chkTodasTurmas.Visible = MostraOpcaoTurmas
        chkDataImpressao.Visible = MostraDataImpressao
        chkOrdemProcesso.Visible = MostraOpcaoOrdemAlunos
        chkIncluirHoraInicioFim.Checked = Not IsTempo
        chkIncluirHoraInicioFim.Visible = IsTempo
    End Sub
End Class
