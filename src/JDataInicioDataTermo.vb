' Shows a dialog that collects a start date and an end date, optionally with a combo selection or
' an Excel/PDF choice, and checks them against the current school year before passing them to a
' callback the caller supplies. The caller sets the write-only properties first, then calls
' PopulateForm to lay out the controls, and may call UnblockDatesLimitIfCEFOrVOC to switch off the
' school-year range checks. Clicking the print button runs BadDataOn. Only when it finds no errors
' does the form close and invoke DatasEscolhidasComCmb if the combo is shown, or DatasEscolhidas
' otherwise.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarMais.Core.Shared
Public Class JDataInicioDataTermo
    ''' <summary>
    ''' Callback used when the combo is hidden. It receives both dates (time part stripped) and the
    ''' chosen download format.
    ''' </summary>
    Public DatasEscolhidas As Action(Of DateTime, DateTime, DownloadContentType)
    Public DatasEscolhidasComCmb As Action(Of DateTime, DateTime, DataRowView)

    Private mostraCmb As Boolean
    Private mostraDownloadOptions As Boolean
    Private mostraDataInicio As Boolean = True
    Private dataSource As DataView
    Private displayMember, valueMember As String
    ''' <summary>
    ''' A value of -1 turns off the maximum-span check. Any value of 0 or more limits how many days
    ''' the end date may be after the start date.
    ''' </summary>
    Private diasDiferenca As Integer = -1
    ''' <summary>
    ''' Controls the school-year bounds checks in BadDataOn. The start-after-end check and the span
    ''' check do not depend on it.
    ''' </summary>
    Private doValidations As Boolean = True
    Private formato As DownloadContentType = DownloadContentType.PDF

    Public WriteOnly Property _MostraCmb As Boolean
        Set(ByVal value As Boolean)
            mostraCmb = value
        End Set
    End Property

    Public WriteOnly Property _MostraDownloadOptions As Boolean
        Set(ByVal value As Boolean)
            mostraDownloadOptions = value
        End Set
    End Property

    Public WriteOnly Property _MostraDataInicio As Boolean
        Set(ByVal value As Boolean)
            mostraDataInicio = value
        End Set
    End Property


    Public WriteOnly Property _DataSource As DataView
        Set(ByVal value As DataView)
            dataSource = value
        End Set
    End Property

    Public WriteOnly Property _DisplayMember As String
        Set(ByVal value As String)
            displayMember = value
        End Set
    End Property

    Public WriteOnly Property _ValueMember As String
        Set(ByVal value As String)
            valueMember = value
        End Set
    End Property

    Public WriteOnly Property _DiasDiferenca As Integer
        Set(ByVal value As Integer)
            diasDiferenca = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the flags set through the properties, so those must be assigned before this call.
    ''' </summary>
    Public Sub PopulateForm(Optional tituloJanela As String = "DATAS", Optional nomeDaLabel As String = "")

        Me.Text = tituloJanela.ToUpper()

        ' The combo takes priority. If both flags are set, the Excel option and its label stay
        ' hidden and the format stays PDF.
        If mostraCmb OrElse mostraDownloadOptions Then
            Me.FlowLayoutPanel2.Visible = True
            If mostraCmb Then
                Me.lblCmb.Text = nomeDaLabel
                PreencheCmb()
                Me.lblCmb.Visible = True
                Me.cmb.Visible = True
            Else
                Me.Label1.Visible = True
                Me.rbtExcel.Visible = True
            End If

        Else
            Me.Size = New Size(359, 120)
        End If

        lblDe.Visible = mostraDataInicio
        DTPDataInicio.Visible = mostraDataInicio
        If mostraDataInicio Then
            ' Defaults the start date to the date part of the current school year's Inicio1PGlobal
            ' value from the session.
            DTPDataInicio.Value = SessionHelper.GetFromSession.AnoLectivo.Inicio1PGlobal.Date
        Else
            Me.Size = New Size(259, 120)
            Me.FlowLayoutPanel2.Location = New Point(21, 46)
        End If
    End Sub

    Public Sub UnblockDatesLimitIfCEFOrVOC(pksTurma As List(Of Integer))
        Dim turmaServ As New TurmaServiceNovoLayout

        Dim niveisDicionario = turmaServ.VerificaAnoTurmaPelasTurmas(pksTurma)
        ' Each flag is True when no class in the dictionary is marked with that level. Because of
        ' this, doValidations stays True only when no class is CEF or vocational, and a single
        ' such class turns the range checks off.
        Dim hasCEF = niveisDicionario.Values.Where(Function(v) v(NivelEnsino.CursosEducacaoFormacao)).Count = 0
        Dim hasVOC = niveisDicionario.Values.Where(Function(v) v(NivelEnsino.CursoVocacionalBasico)).Count = 0

        doValidations = hasCEF AndAlso hasVOC
    End Sub

    Private Sub PreencheCmb()
        Gui.FillCombo(cmb, dataSource, displayMember, valueMember)
        ' With exactly two items the second one is selected automatically. Otherwise the selection
        ' is cleared, so the user must choose and BadDataOn rejects an empty choice.
        If cmb.Items.Count = 2 Then cmb.SelectedIndex = 1 Else cmb.SelectedItem = Nothing
    End Sub

    Private Sub btGravar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btImprimir.Click
        If Not BadDataOn() Then
            Me.Close()
            Me.Dispose()
            ' formato starts as PDF and changes only if the Excel radio button is checked. The
            ' combo callback never receives it.
            If rbtExcel.Checked Then formato = DownloadContentType.Xlsx

            If mostraCmb Then
                If Not DatasEscolhidasComCmb Is Nothing Then DatasEscolhidasComCmb.Invoke(Me.DTPDataInicio.Value.Date, Me.DTPDataTermo.Value.Date, cmb.SelectedItem)
            Else
                If Not DatasEscolhidas Is Nothing Then DatasEscolhidas.Invoke(Me.DTPDataInicio.Value.Date, Me.DTPDataTermo.Value.Date, formato)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Collects every failing rule into one message and shows it as a single warning. Returns True
    ''' if anything failed, so the caller closes only on False.
    ''' </summary>
    Private Function BadDataOn() As Boolean
        Dim i = SessionHelper.GetFromSession
        Dim dataMinAnoCorrente As Date = AnoLetivoService.DaDataMinima(i.AnoLectivo.Inteiro)
        Dim dataMaxAnoCorrente As Date = AnoLetivoService.DaDataMaxima(i.AnoLectivo.Inteiro)
        Dim MessageError As String = ""

        If mostraDataInicio Then

            If Me.DTPDataInicio.Value.Date > Me.DTPDataTermo.Value.Date Then
                MessageError &= "A Data de Início não pode ser maior do que a Data de Termo." & vbNewLine
            End If
            If doValidations Then
                If Me.DTPDataInicio.Value.Date < dataMinAnoCorrente Then
                    MessageError &= "A Data de início não está dentro do Ano Lectivo actual." & vbNewLine
                End If
            End If

            If diasDiferenca > -1 Then
                ' Example: with diasDiferenca = 7 and a start of 1 March, the limit is 8 March, so
                ' an end date of 9 March fails. A value of 0 allows only the same day.
                Dim dataLimite = Me.DTPDataInicio.Value.AddDays(diasDiferenca)
                If Me.DTPDataTermo.Value.Date > dataLimite.Date Then
                    MessageError &= "Apenas pode haver " & diasDiferenca & " dia(s) de diferença entre as datas." & vbNewLine
                End If
            End If

        Else
            ' When the start date is hidden, only the end date is checked against the year's
            ' minimum.
            If doValidations Then
                If Me.DTPDataTermo.Value.Date < dataMinAnoCorrente Then
                    MessageError &= "A Data de termo não está dentro do Ano Lectivo actual." & vbNewLine
                End If
            End If

        End If

        ' The upper bound applies whether or not the start date is shown.
        If doValidations Then
            If Me.DTPDataTermo.Value.Date > dataMaxAnoCorrente Then
                MessageError &= "A Data de termo não está dentro do Ano Lectivo actual." & vbNewLine
            End If
        End If

        ' Tests SelectedValue rather than SelectedItem, so an item without a value also counts as
        ' not selected.
        If mostraCmb AndAlso cmb.SelectedValue Is Nothing Then
            MessageError &= "Não seleccionou '" & lblCmb.Text & "'."
        End If

        If MessageError = "" Then
            Return False
        Else
            MyMsg.W(MessageError)
            Return True
        End If
    End Function

    Private Sub JDataInicioDataTermo_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Dispose()
    End Sub

End Class
