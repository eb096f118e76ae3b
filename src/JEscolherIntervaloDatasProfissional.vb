' Provides a date-range dialog for printing. The caller sets Data_Minima, Data_Maxima,
' validaIntervaloDatas and MostraOpcaoWord, may call PopulateForm, and then shows the form. On
' load the pickers get default dates, unless the first PopulateForm overload has already supplied
' a start date. Clicking print validates the range, closes and disposes the form, and passes the
' chosen dates and checkbox states to PodeImprimir.
Imports System.ComponentModel
Imports Gizmox.WebGUI.Forms

Public Class JEscolherIntervaloDatasProfissional
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' The arguments are, in order: start, end, Word output, print date, process order and all
    ''' subjects. If it is Nothing, the dialog simply closes.
    ''' </summary>
    Public PodeImprimir As Action(Of DateTime, DateTime, Boolean, Boolean, Boolean, Boolean)


#Region "Propriedades"
    ''' <summary>
    ''' This is the inclusive lower bound for validation, and the fallback value for both pickers on
    ''' load.
    ''' </summary>
    Private _Data_Minima As Date
    <Browsable(False)>
    Public Property Data_Minima() As Date
        Get
            Return _Data_Minima
        End Get
        Set(ByVal Value As Date)
            _Data_Minima = Value
        End Set
    End Property

    Private _Data_Maxima As Date
    <Browsable(False)>
    Public Property Data_Maxima() As Date
        Get
            Return _Data_Maxima
        End Get
        Set(ByVal Value As Date)
            _Data_Maxima = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Campo que indica se tem de validar as datas devido ao "TotDiasFaltados" 
    ''' que nesta escola é indicado por ano letivo
    ''' </summary>
    ''' <remarks></remarks>
    Private _validaIntervaloDatas As Boolean
    ''' <summary>
    ''' When True, the range is checked against the bounds even if the configuration flag is off.
    ''' </summary>
    <Browsable(False)>
    Public Property validaIntervaloDatas() As Boolean
        Get
            Return _validaIntervaloDatas
        End Get
        Set(ByVal Value As Boolean)
            _validaIntervaloDatas = Value
        End Set
    End Property

    '   Variaveis locais
    Private _DataInicial As String = ""

    Private _MostraOpcaoWord As Boolean
    <Browsable(False)>
    Public Property MostraOpcaoWord() As Boolean
        Get
            Return _MostraOpcaoWord
        End Get
        Set(ByVal Value As Boolean)
            _MostraOpcaoWord = Value
        End Set
    End Property


    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click


        ' This compares full DateTime values, including the time of day, before any bound checks
        ' run.
        If (DTPDataInicio.Value > DTPDataFim.Value) Then
            MyMsg.W("A data de inicio não pode ser maior do que a data de fim.", "Validação de informação")
            Return
        End If

        'se todas as disciplinas então não é preciso validar datas
        If chkTodasDisciplinasCurso.Checked = False Then
            ' Either condition turns on the bound checks. Because of the surrounding test, ticking
            ' the all-subjects option skips them entirely.
            If (ApplicationHelper.GetFromApplication().Config_profissional.ConfigTotalFaltasPorAnoLectivo = True Or validaIntervaloDatas = True) Then
                ' Only the date parts are compared, so both bounds are inclusive and the time of
                ' day is ignored. All four failing cases show the same message.
                If DTPDataInicio.Value.Date < Data_Minima Then
                    MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                    Return
                ElseIf DTPDataInicio.Value.Date > Data_Maxima Then
                    MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                    Return
                ElseIf (DTPDataFim.Value.Date < Data_Minima) Then
                    MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                    Return
                ElseIf (DTPDataFim.Value.Date > Data_Maxima) Then
                    MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                    Return
                End If
            End If
        End If

        ' The callback below runs after Close and Dispose and still reads the picker and checkbox
        ' values.
        Close()
        Dispose()

        'aqui deve mandar a informação
        If MostraOpcaoWord = True Then
            If PodeImprimir IsNot Nothing Then
                PodeImprimir(DTPDataInicio.Value, DTPDataFim.Value, CkWord.Checked, chkDataImpressao.Checked, chkOrdemProcesso.Checked, chkTodasDisciplinasCurso.Checked)
            End If
        Else
            If PodeImprimir IsNot Nothing Then
                PodeImprimir(DTPDataInicio.Value, DTPDataFim.Value, False, chkDataImpressao.Checked, chkOrdemProcesso.Checked, chkTodasDisciplinasCurso.Checked)
            End If
        End If

    End Sub


    Private Sub EscolherIntervaloDatas_Load(sender As Object, e As EventArgs) Handles _
        MyBase.Load

        Me.CkWord.Visible = MostraOpcaoWord

        ' _DataInicial is set only by the first PopulateForm overload, so dates supplied there are
        ' not overwritten here.
        If _DataInicial = "" Then
            ' Today's date is compared inclusively with both bounds; outside them, both pickers
            ' start at Data_Minima.
            If DateTime.Today >= Data_Minima And DateTime.Today <= Data_Maxima Then
                ' DateTime.Now carries the current time, unlike the Today value tested above.
                DTPDataInicio.Value = DateTime.Now
                DTPDataFim.Value = DateTime.Now
            Else
                DTPDataInicio.Value = Data_Minima
                DTPDataFim.Value = Data_Minima
            End If
        End If

    End Sub

    ''' <summary>
    ''' This must run before the form loads so that its start date survives the defaults in Load.
    ''' The end date always starts at the current moment.
    ''' </summary>
    Public Sub PopulateForm(DataInicio As DateTime, MostraDataImpressao As Boolean, MostraOpcaoOrdemAlunos As Boolean, MostraOpcaoTodasDisciplinas As Boolean)
        DTPDataInicio.Value = DataInicio
        _DataInicial = DataInicio.ToShortDateString
        DTPDataFim.Value = DateTime.Now
        Me.chkDataImpressao.Visible = MostraDataImpressao
        Me.chkOrdemProcesso.Visible = MostraOpcaoOrdemAlunos
        Me.chkTodasDisciplinasCurso.Visible = MostraOpcaoTodasDisciplinas

        ' The process-order box is pre-checked from configuration only when it is shown and the
        ' SingularCases check passes.
        If MostraOpcaoOrdemAlunos AndAlso EnsinoBasico.Vars.SingularCases.EscolaProfissionalIxtalor() Then
            Me.chkOrdemProcesso.Checked = ApplicationHelper.GetFromApplication().Config_profissional.NumPautaTurmaProcesso
        End If
    End Sub
    ''' <summary>
    ''' This overload only toggles visibility and leaves _DataInicial empty, so Load still applies
    ''' the default dates.
    ''' </summary>
    Public Sub PopulateForm(MostraOpcaoTodasDisciplinas As Boolean)
        Me.chkTodasDisciplinasCurso.Visible = MostraOpcaoTodasDisciplinas
    End Sub
End Class
