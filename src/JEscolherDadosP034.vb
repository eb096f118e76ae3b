' Dialog that collects a date range, output options and a school year, validates them and passes
' them to a caller-supplied callback. The caller sets Data_Minima, Data_Maxima and optionally
' validaIntervaloDatas before the form loads, because the Load handler uses them to preset the
' pickers. FillAnosEscolares fills the year combo; if the combo has no selected item, year 0 is
' sent. The print handler closes the form before invoking the callback.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports System.ComponentModel

Public Class JEscolherDadosP034
    Inherits FormBase

    ''' <summary>
    ''' Delegate do form para devolver os intervalos das datas escolhidas
    ''' </summary>
    Public PodeImprimir As Action(Of DateTime, DateTime, Boolean, Boolean, Boolean, Boolean, Integer, Boolean, Boolean)

    Private _Data_Minima As DateTime
    <Browsable(False)> _
    Public Property Data_Minima() As DateTime
        Get
            Return _Data_Minima
        End Get
        Set(ByVal value As DateTime)
            _Data_Minima = value
        End Set
    End Property

    Private _Data_Maxima As DateTime
    <Browsable(False)> _
    Public Property Data_Maxima() As DateTime
        Get
            Return _Data_Maxima
        End Get
        Set(ByVal value As DateTime)
            _Data_Maxima = value
        End Set
    End Property

    Private _validaIntervaloDatas As Boolean
    <Browsable(False)> _
    Public Property validaIntervaloDatas() As Boolean
        Get
            Return _validaIntervaloDatas
        End Get
        Set(ByVal value As Boolean)
            _validaIntervaloDatas = value
        End Set
    End Property

    Public Sub FillAnosEscolares()
        Dim DTAnos As New DataTable
        DTAnos.Columns.Add("ID", GetType(Integer))
        DTAnos.Columns.Add("Valor", GetType(String))
        DTAnos.AcceptChanges()
        DTAnos.Rows.Add(New Object() {0, "<Todos>"})
        DTAnos.Rows.Add(New Object() {14, "1(10)"})
        DTAnos.Rows.Add(New Object() {15, "2(11)"})
        DTAnos.Rows.Add(New Object() {16, "3(12)"})

        Gui.FillCombo(cmbAnos, DTAnos, "Valor", "ID")

        cmbAnos.SelectedValue = 0
    End Sub

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        ' Each failed check shows a warning and returns with the form still open, so the user can
        ' correct the input.
        If DTPDataInicio.Value > DTPDataFim.Value Then
            MyMsg.W("A data de inicio não pode ser maior do que a data de fim.", "Validação de Informação")
            Exit Sub
        End If

        ' The range check runs if either the application configuration flag or
        ' validaIntervaloDatas is set.
        If ApplicationHelper.GetFromApplication().Config_profissional.ConfigTotalFaltasPorAnoLectivo Or validaIntervaloDatas Then
            ' Lower bounds compare full date and time, but upper bounds compare dates only. For
            ' example, with Data_Maxima at 30 June 00:00, an end of 30 June 15:00 still passes.
            If DTPDataInicio.Value < Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de Informação")
                Exit Sub
            End If

            If DTPDataInicio.Value.Date > Data_Maxima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de Informação")
                Exit Sub
            End If

            If DTPDataFim.Value < Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de Informação")
                Exit Sub
            End If

            If DTPDataFim.Value.Date > Data_Maxima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de Informação")
                Exit Sub
            End If
        End If

        ' At least one of the classes or support components must be ticked.
        If chkAulas.Checked = False AndAlso chkApoios.Checked = False Then
            MyMsg.W("Tem que escolher pelo menos um dos componentes.", "Validação de Informação")
            Exit Sub
        End If

        Dim anoEscolar As Integer = 0
        If cmbAnos.SelectedItem IsNot Nothing Then
            anoEscolar = CInt(cmbAnos.SelectedValue)
        End If

        Me.Dispose()
        Me.Close()

        If Not PodeImprimir Is Nothing Then
            PodeImprimir.Invoke(DTPDataInicio.Value, DTPDataFim.Value, chkNomeReduzido.Checked, chkExcel.Checked, chkAulas.Checked, chkApoios.Checked, anoEscolar, chkDocentesExternos.Checked, chkSumariosFCT.Checked)
        End If


    End Sub

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Private _DataInicial As String = ""
    Private Sub EscolherIntervaloDatas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _DataInicial = "" Then
            ' Both pickers start at the current time only if it lies strictly between the bounds;
            ' otherwise both start at Data_Minima.
            If System.DateTime.Now > Me.Data_Minima And System.DateTime.Now < Me.Data_Maxima Then
                DTPDataInicio.Value = System.DateTime.Now
                DTPDataFim.Value = System.DateTime.Now
            Else
                DTPDataInicio.Value = Me.Data_Minima
                DTPDataFim.Value = Me.Data_Minima
            End If
        End If

    End Sub

End Class
