' Dialog for choosing a date (dd-MM-yyyy) and an optional time (HH:mm), with the text boxes kept
' in step with a calendar. The calendar's MinDate and MaxDate set the allowed range. PopulateForm
' fills the starting values. OK runs BadDataOn, then SendData passes the parsed value to
' OnNovaData. Delete passes Nothing instead. Either way the dialog then closes and disposes
' itself. IncluirHora controls whether the time is shown and parsed.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarServices

Public Class JInsereDataEHora

    Private Const __FORMATO_HORA__ = "HH:mm"

    Public Property OnNovaData As Action(Of Date?)
    Private sUtil As New GLOBAL_.UtilService

    Private _obrigatoria As Boolean
    ''' <summary>
    ''' Time is included by default. When it is off, the time box is hidden and
    ''' ConverteStringParaDate ignores the time text.
    ''' </summary>
    Private _incluiHora As Boolean = True

#Region " PROPRIEDADES "
    Public WriteOnly Property IncluirHora As Boolean
        Set(value As Boolean)
            _incluiHora = value
            txtHora.Visible = value
        End Set
    End Property

    'Datas minima e maxima para a Data
    Public Property DataMinima As DateTime
        Get
            Return calendar.MinDate
        End Get
        Set(value As DateTime)
            calendar.MinDate = value
            btnHoje.Visible = PodeMostrarBotaoH()
        End Set
    End Property

    Public Property DataMaxima As DateTime
        Get
            Return calendar.MaxDate
        End Get
        Set(value As DateTime)
            calendar.MaxDate = value
            btnHoje.Visible = PodeMostrarBotaoH()
        End Set
    End Property
#End Region

#Region " FORM "
    Public Sub PopulateForm(obrigatoria As Boolean, Optional data As String = "", Optional hora As String = "")
        ' A missing or invalid date string converts to Nothing, so this takes the same path as
        ' calling with no value.
        PopulateForm(obrigatoria, ConverteStringParaDate(data, hora))
    End Sub

    Public Sub PopulateForm(obrigatoria As Boolean, valor As Date?)
        Me._obrigatoria = obrigatoria
        btnDel.Visible = Not obrigatoria

        If valor.HasValue Then
            ' TrySetDate may clamp the date to the allowed range. The date box shows the
            ' calendar's (possibly clamped) date, while the time comes from valor.
            TrySetDate(valor.Value)
            txtData.Text = calendar.Value.To_ddmmyyyy_ZeroPadded
            txtHora.Text = valor.Value.ToString(__FORMATO_HORA__)
            GoTo Focus
        End If

        ' With no value, the calendar opens on today, clamped to the range. Mandatory mode
        ' prefills today and the current time; otherwise both boxes start empty.
        Dim agora = Now
        TrySetDate(agora.Date)
        If _obrigatoria Then
            txtData.Text = calendar.Value.To_ddmmyyyy_ZeroPadded
            txtHora.Text = agora.ToString(__FORMATO_HORA__)
        Else
            txtData.Text = ""
            txtHora.Text = ""
        End If

Focus:
        txtData.Focus()
    End Sub

    Public Sub DefineIntervaloDatasValido(dataMinima As DateTime, dataMaxima As DateTime)
        ' The call is ignored if either bound is DateTime.MinValue or the range is inverted, and
        ' the current range is kept.
        If New DateTime() {dataMinima.Date, dataMaxima.Date}.Contains(DateTime.MinValue) Then Return
        If dataMinima > dataMaxima Then Return

        calendar.MinDate = dataMinima
        calendar.MaxDate = dataMaxima
        btnHoje.Visible = PodeMostrarBotaoH()
    End Sub
#End Region

#Region " MANIPULACAO DE DATAS "
    Private Sub calendar_ValueChanged(sender As Object, e As EventArgs) Handles calendar.ValueChanged
        SincronizaData()
    End Sub

    Private Sub btnHoje_Click(sender As Object, e As EventArgs) Handles btnHoje.Click
        TrySetDate(Today)
        SincronizaData()
    End Sub

    Private Sub SincronizaData()
        If txtData.Text <> calendar.Value.To_ddmmyyyy_ZeroPadded Then
            txtData.Text = calendar.Value.To_ddmmyyyy_ZeroPadded
        End If

        ' A time box that is empty or holds only the ':' separator gets the current time.
        If Me._incluiHora AndAlso String.IsNullOrWhiteSpace(txtHora.Text.Replace(":", "")) Then
            txtHora.Text = Now.ToString(__FORMATO_HORA__)
        End If
    End Sub

    Private Sub btnDel_Click(sender As Object, e As EventArgs) Handles btnDel.Click
        SendData(Nothing)
    End Sub

    Private Function BadDataOn() As Boolean
        Dim erros As New Dictionary(Of String, Boolean)

        Dim eData = sUtil.EData(txtData.Text)
        Dim data = ConverteStringParaDate(txtData.Text, txtHora.Text)

        ' A box holding only its separator characters counts as empty.
        Dim dataPreenchida = Not String.IsNullOrWhiteSpace(txtData.Text.Replace("-", ""))
        Dim horaPreenchida = Not String.IsNullOrWhiteSpace(txtHora.Text.Replace(":", ""))

        ' A date is required if the field is mandatory or anything was typed. Example:
        ' non-mandatory with both boxes empty gives no error, and OK then sends Nothing.
        erros("Data inválida!" & vbNewLine & "Formato da data: dd-mm-aaaa.") =
            ((_obrigatoria OrElse dataPreenchida OrElse (_incluiHora AndAlso horaPreenchida)) AndAlso Not eData)

        ' The time is only checked when IncluirHora is on.
        erros("Hora inválida!" & vbNewLine & "Formato da hora: HH:MM.") =
            ((_obrigatoria OrElse dataPreenchida OrElse horaPreenchida) AndAlso
             (_incluiHora AndAlso Not (sUtil.EHora(txtHora.Text))))

        ' Only the date part is compared with the range, so the time cannot push the value out of
        ' bounds.
        erros("A data escolhida não se encontra dentro dos limites estabelecidos.") =
            eData AndAlso data.HasValue AndAlso
            Not data.Value.Date.IsBetween(calendar.MinDate, calendar.MaxDate)

        Return Utils.BadDataOn(erros)
    End Function

    ''' <summary>
    ''' Enter in either box acts like clicking OK, including validation.
    ''' </summary>
    Private Sub txt_EnterKeyDown(objSender As Object, objArgs As KeyEventArgs) Handles txtData.EnterKeyDown, txtHora.EnterKeyDown
        btnOK.PerformClick()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If BadDataOn() Then Return
        SendData(ConverteStringParaDate(txtData.Text, txtHora.Text))
    End Sub

    Private Sub SendData(valor As Date?)
        ' The callback runs before the form closes and receives Nothing when the user deletes.
        If OnNovaData IsNot Nothing Then OnNovaData.Invoke(valor)
        Me.Close()
        Me.Dispose()
    End Sub

    Private Function ConverteStringParaDate(data As String, hora As String) As Date?
        Dim dtResultado As Date? = Nothing

        dtResultado = Nothing

        If sUtil.EData(data) Then
            dtResultado = Utils.CDateMinhaNullable(data, "dd-MM-yyyy")

            ' Without a time (or with IncluirHora off), the result is the date at midnight.
            If _incluiHora AndAlso (dtResultado IsNot Nothing) AndAlso Not String.IsNullOrWhiteSpace(hora) Then
                dtResultado = dtResultado.Value.AddTime(hora)
            End If
        End If

        Return dtResultado
    End Function

    Private Sub TrySetDate(data As Date)
        If data.Date.IsBetween(calendar.MinDate, calendar.MaxDate) Then
            calendar.Value = data.Date
            Return
        End If

        ' Out-of-range dates snap to the nearer bound, and a tie goes to MaxDate. Example: with a
        ' range of 01-01 to 31-01, the date 10-02 is 40 days from MinDate and 9 from MaxDate, so
        ' 31-01 is chosen.
        Dim MinDiff = Math.Abs((calendar.MinDate.Date - data.Date).Ticks)
        Dim MaxDiff = Math.Abs((calendar.MaxDate.Date - data.Date).Ticks)

        If MinDiff < MaxDiff Then
            calendar.Value = calendar.MinDate
        Else
            calendar.Value = calendar.MaxDate
        End If
    End Sub

    Private Function PodeMostrarBotaoH() As Boolean
        ' The Today button is only shown when today falls inside the allowed range.
        Return Today.IsBetween(calendar.MinDate, calendar.MaxDate)
    End Function
#End Region

End Class
