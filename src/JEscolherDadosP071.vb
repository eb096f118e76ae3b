' A form that collects the settings for a print: a start date, an end date, a percentage of 5% or
' 7%, and three check-box options. The caller sets Data_Minima, Data_Maxima and
' validaIntervaloDatas, then calls PopulateForm, which seeds both date pickers and fills the
' percentage list. When BtImprimir is clicked, BtGravar_Click validates the choices, closes the
' form and passes them to the PodeImprimir callback if one was assigned. Nothing is printed here.
Imports Gizmox.WebGUI.Forms

Public Class JEscolherDadosP071
    Inherits InovarMais.Core.Web.FormBase


    ''' <summary>
    ''' Callback run after the checks pass. Its arguments, in order, are the start date, the end
    ''' date, the percentage as a Decimal (0.05 or 0.07), its display text, the Word check box, the
    ''' class-order check box and the current-class-this-year check box.
    ''' </summary>
    Public PodeImprimir As Action(Of DateTime, DateTime, Decimal, String, Boolean, Boolean, Boolean)
    ''' <summary>
    ''' Lower limit of the allowed range. PopulateForm also places both pickers on it when today
    ''' falls outside the range.
    ''' </summary>
    Private _Data_Minima As Date
    <ComponentModel.Browsable(False)>
    Public Property Data_Minima As Date
        Get
            Data_Minima = _Data_Minima
        End Get
        Set(value As Date)
            _Data_Minima = value
        End Set
    End Property

    Private _Data_Maxima As Date
    <ComponentModel.Browsable(False)>
    Public Property Data_Maxima As Date
        Get
            Data_Maxima = _Data_Maxima
        End Get
        Set(value As Date)
            _Data_Maxima = value
        End Set
    End Property

    ''' <summary>
    ''' When true, the Data_Minima to Data_Maxima range check in BtGravar_Click runs even if the
    ''' configuration flag for total absences per school year is off.
    ''' </summary>
    Private _validaIntervaloDatas As Boolean
    <ComponentModel.Browsable(False)>
    Public Property validaIntervaloDatas As Boolean
        Get
            validaIntervaloDatas = _validaIntervaloDatas
        End Get
        Set(value As Boolean)
            _validaIntervaloDatas = value
        End Set
    End Property

    Private _MostraOpcaoWord As Boolean
    <ComponentModel.Browsable(False)>
    Public Property MostraOpcaoWord As Boolean
        Get
            MostraOpcaoWord = _MostraOpcaoWord
        End Get
        Set(value As Boolean)
            _MostraOpcaoWord = value
        End Set
    End Property

    ''' <summary>
    ''' Gravar os dados Para Impressão
    ''' </summary>
    ''' <param name="sender"></param>
    Private Sub BtGravar_Click(sender As System.Object, e As System.EventArgs) Handles BtImprimir.Click

        ' The checks run in order. The first failure shows a warning and leaves the form open, so
        ' the user can correct the input and click again.
        If Me.DTPDataInicio.Value > Me.DTPDataFim.Value Then
            MyMsg.W("A Data de Inicio não pode ser maior do que a Data de Fim.", "Validação de Informação")
            Exit Sub
        End If

        If cmbPercentagem.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou a Percentagem.", "Validação de Informação")
            cmbPercentagem.Focus()
            Exit Sub
        End If

        ' Or evaluates both sides, and either one being true turns on the range checks below.
        If ApplicationHelper.GetFromApplication().Config_profissional.ConfigTotalFaltasPorAnoLectivo Or validaIntervaloDatas = True Then
            ' The lower bounds compare full date-times, but the upper bounds compare only the
            ' calendar day, so any time on Data_Maxima's day still passes.
            If Me.DTPDataInicio.Value < Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de Informação")
                Exit Sub
            End If
            If Me.DTPDataInicio.Value.Date > Data_Maxima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de Informação")
                Exit Sub
            End If

            If Me.DTPDataFim.Value < Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de Informação")
                Exit Sub
            End If
            If Me.DTPDataFim.Value.Date > Data_Maxima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de Informação")
                Exit Sub
            End If
        End If

        Me.Dispose()
        Me.Close()

        If PodeImprimir IsNot Nothing Then
            ' CDec turns the bound Valor into a Decimal. For example, selecting "7% FI" passes
            ' 0.07 and the text "7% FI".
            PodeImprimir.Invoke(Me.DTPDataInicio.Value, Me.DTPDataFim.Value, CDec(cmbPercentagem.SelectedValue), cmbPercentagem.GetItemText(cmbPercentagem.SelectedItem), Me.CkWord.Checked, Me.chkOrdemNaTurma.Checked, Me.chkApenasAlunoTurmaCorrenteAnoLetivo.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Fechar o form
    ''' </summary>
    ''' <param name="sender"></param>
    Private Sub BtFechar_Click(sender As System.Object, e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Seleção da percentagem
    ''' de faltas
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PreenchePercentagem()

        Dim dt As New DataTable
        dt.Columns.Add("Valor", GetType(Decimal))
        dt.Columns.Add("Texto", GetType(String))

        dt.AcceptChanges()
        ' Each row pairs a Decimal value with its label. Valor is what the callback receives and
        ' Texto is what the user sees.
        dt.Rows.Add(0.05, "5% FI")
        dt.Rows.Add(0.07, "7% FI")
        dt.AcceptChanges()

        Gui.FillCombo(cmbPercentagem, dt, "Texto", "Valor")

        'Fica a existir a opção entre os 5 e 7 por cento
        'Mas com o valor de 5% por omissão para os anos posteriores a 2011
        If SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro > 2011 Then
            Me.cmbPercentagem.SelectedValue = 0.05
        Else
            Me.cmbPercentagem.SelectedValue = 0.07
        End If
    End Sub

    ''' <summary>
    ''' Preencher 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PopulateForm()
        ' Today's date is compared inclusively with both limits; outside them, both pickers
        ' start on Data_Minima.
        If Date.Today >= Data_Minima And Date.Today <= Data_Maxima Then
            ' Date.Now also puts the current time of day into both pickers.
            Me.DTPDataInicio.Value = Date.Now
            Me.DTPDataFim.Value = Date.Now
        Else
            Me.DTPDataInicio.Value = Data_Minima
            Me.DTPDataFim.Value = Data_Minima
        End If


        ' The class-order box is preset only in this special case, to the opposite of the
        ' NumPautaTurmaProcesso setting. Otherwise it is left unchanged.
        If EnsinoBasico.Vars.SingularCases.EscolaProfissionalIxtalor() Then
            chkOrdemNaTurma.Checked = Not ApplicationHelper.GetFromApplication.Config_profissional.NumPautaTurmaProcesso
        End If

        'Preenche a percentagem que pode ser escolhida
        PreenchePercentagem()
    End Sub

End Class
