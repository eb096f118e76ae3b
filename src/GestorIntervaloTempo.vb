''' <summary>
''' Edits a TimeSpan through up to three numeric boxes for days, hours and minutes, with an optional
''' panel showing the interval as Portuguese text. Formato decides which boxes show; changing it or
''' IncluirLegenda refills the boxes from the stored value, rewrites the text and resizes the
''' control. Typing updates the stored value live, while Enter or leaving a box also rewrites the
''' boxes in normalized form. The shared _filling flag suppresses this work while the code itself
''' writes to the boxes or sets defaults.
''' </summary>
Public Class GestorIntervaloTempo
    Inherits InovarMais.Core.Web.UserControlBase

    Public Sub New()
        Me.InitializeComponent()

        If Not Me.IsInDesignMode Then
            Me._ts = Nothing
            ' _filling stays True while the defaults are set, so AjustaControlos skips its work
            ' here and the Load handler does the first layout.
            Me._filling = True
            Formato = OpcoesFormato.DiasHorasEMinutos
            IncluirLegenda = True
            Me._filling = False
        End If
    End Sub

    Private Sub GestorIntervaloTempo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        AjustaControlos()

        If Not Me.IsInDesignMode Then
            txtDias.Validator = Utils.PositiveInteger
            txtHoras.Validator = Utils.PositiveInteger
            txtMinutos.Validator = Utils.PositiveInteger
        End If
    End Sub

    Public Enum OpcoesFormato
        DiasHorasEMinutos
        DiasEHoras
        HorasEMinutos
        Minutos
    End Enum

    Private _formato As OpcoesFormato

    Public Property Formato As OpcoesFormato
        Get
            Return _formato
        End Get
        Set(value As OpcoesFormato)
            _formato = value
            AjustaControlos()
        End Set
    End Property

    Private _incluirLegenda As Boolean
    Public Property IncluirLegenda As Boolean
        Get
            Return _incluirLegenda
        End Get
        Set(value As Boolean)
            _incluirLegenda = value
            AjustaControlos()
        End Set
    End Property

    Private Sub AjustaControlos()
        If Not _filling Then
            txtDias.Visible = True
            txtHoras.Visible = True
            txtMinutos.Visible = True
            pnlDescricaoIntervalo.Visible = _incluirLegenda

            ' txtMinutos is hidden only in DiasEHoras and txtHoras is shown there, so every format
            ' leaves at least one box visible.
            Select Case _formato
                Case OpcoesFormato.Minutos
                    txtDias.Visible = False
                    txtHoras.Visible = False
                Case OpcoesFormato.HorasEMinutos
                    txtDias.Visible = False
                Case OpcoesFormato.DiasEHoras
                    txtMinutos.Visible = False
            End Select

            PreencheControlos()
            ActualizaLabel()
            AjustaTamanho()
        End If
    End Sub

    Private Sub AjustaTamanho()
        Dim intVisiveis As Integer = (If(txtDias.Visible, 1, 0)) + (If(txtHoras.Visible, 1, 0)) + (If(txtMinutos.Visible, 1, 0))
        Dim intLarguraControlo As Integer = 0
        ' Because at least one box is visible, the division never divides by zero. Example: a
        ' panel 150 wide with two visible boxes gives 75 per box, and hidden boxes get width 0.
        Integer.TryParse(Math.Floor(flpConfiguracaoIntervalo.Width / intVisiveis).ToString, intLarguraControlo)

        Me.SuspendLayout()
        txtDias.Width = If(txtDias.Visible, intLarguraControlo, 0)
        txtHoras.Width = If(txtHoras.Visible, intLarguraControlo, 0)
        txtMinutos.Width = If(txtMinutos.Visible, intLarguraControlo, 0)
        Me.Width = flpConfiguracaoIntervalo.Width + If(pnlDescricaoIntervalo.Visible, pnlDescricaoIntervalo.Width, 0)
        Me.ResumeLayout(False)
    End Sub

    Private Sub PreencheControlos()
        ' Set while writing the boxes so their TextChanged handlers do not rebuild _ts from
        ' half-written values.
        _filling = True
        txtMinutos.Text = "0"
        txtHoras.Text = "0"
        txtDias.Text = "0"

        ' The largest visible box absorbs the hidden larger units. Example for 1 day 2 h 30 min:
        ' Minutos shows 1590; HorasEMinutos shows 26 and 30; DiasEHoras shows 1 and 2, leaving
        ' minutes out of the boxes.
        Select Case _formato
            Case OpcoesFormato.Minutos
                ' Seconds are rounded here, so 90.5 minutes shows as 91.
                txtMinutos.Text = System.Math.Round(_ts.TotalMinutes, 0, MidpointRounding.AwayFromZero).ToString
            Case OpcoesFormato.HorasEMinutos
                txtMinutos.Text = _ts.Minutes.ToString
                txtHoras.Text = System.Math.Truncate(_ts.TotalHours).ToString
            Case OpcoesFormato.DiasEHoras
                txtHoras.Text = _ts.Hours.ToString
                txtDias.Text = System.Math.Truncate(_ts.TotalDays).ToString
            Case Else
                txtMinutos.Text = _ts.Minutes.ToString
                txtHoras.Text = _ts.Hours.ToString
                txtDias.Text = System.Math.Truncate(_ts.TotalDays).ToString
        End Select

        _filling = False
    End Sub

    Public Property TextBoxCustomFormat As String
        Get
            Return txtDias.CustomTemplate
        End Get
        Set(value As String)
            txtDias.CustomTemplate = value
            txtHoras.CustomTemplate = value
            txtMinutos.CustomTemplate = value
        End Set
    End Property

    Public Property LabelCustomFormat As String
        Get
            Return lblDescricaoIntervalo.CustomTemplate
        End Get
        Set(value As String)
            lblDescricaoIntervalo.CustomTemplate = value
        End Set
    End Property

    Private _ts As TimeSpan

    Public Property Value As TimeSpan
        Get
            Return _ts
        End Get
        Set(value As TimeSpan)
            _ts = value
            PreencheControlos()
            ActualizaLabel()
        End Set
    End Property

    Private Sub txt_EnterKeyDown(ByVal objSender As System.Object, ByVal objArgs As Gizmox.WebGUI.Forms.KeyEventArgs) Handles txtMinutos.EnterKeyDown, txtHoras.EnterKeyDown, txtDias.EnterKeyDown
        ActualizaControlosELablel()
    End Sub

    Private Sub txt_Leave(sender As Object, e As EventArgs) Handles txtMinutos.Leave, txtHoras.Leave, txtDias.Leave
        ActualizaControlosELablel()
    End Sub

    ''' <summary>
    ''' Unlike TextChanged, this also rewrites the boxes, so typed overflow is normalized. For
    ''' example, 30 hours in DiasHorasEMinutos becomes 1 day and 6 hours.
    ''' </summary>
    Private Sub ActualizaControlosELablel()
        If Not _filling Then
            ActualizaTS()
            PreencheControlos()
            ActualizaLabel()
        End If
    End Sub

    Private Sub txt_TextChanged(sender As Object, e As EventArgs) Handles txtMinutos.TextChanged, txtHoras.TextChanged, txtDias.TextChanged
        If Not _filling Then
            ActualizaTS()
            ActualizaLabel()
        End If
    End Sub

    Private Sub ActualizaTS()
        ' The TimeSpan constructor carries overflow across units, so 0, 30, 90 gives 1 day 7 h 30
        ' min. Seconds are always dropped, and hidden boxes hold 0, so minutes are lost in
        ' DiasEHoras.
        _ts = New TimeSpan(Utils.CInteger(txtDias.Text), Utils.CInteger(txtHoras.Text), Utils.CInteger(txtMinutos.Text), 0)
    End Sub
    Private Sub ActualizaLabel()
        lblDescricaoIntervalo.Text = HumanifyTimer()
    End Sub

    Private Function HumanifyTimer() As String
        Dim strDescricao As String = ""

        ' Only nonzero units appear, singular for 1 and plural above. For example, 1 day 2 h 1 min
        ' gives "1 dia 2 horas 1 minuto " with a trailing space, and a zero interval gives an
        ' empty string.
        If _ts.Days >= 1 Then strDescricao &= _ts.Days & If(_ts.Days > 1, " dias ", " dia ")
        If _ts.Hours >= 1 Then strDescricao &= _ts.Hours & If(_ts.Hours > 1, " horas ", " hora ")
        If _ts.Minutes >= 1 Then strDescricao &= _ts.Minutes & If(_ts.Minutes > 1, " minutos ", " minuto ")

        Return strDescricao
    End Function

    Private _filling As Boolean
End Class
