' Edits a postal code split into a four-digit part, a three-digit part and a read-only locality,
' and keeps the public CodPostal DTO in step with the text boxes. Each Populate overload builds
' CodPostal first and then calls Init, which copies the DTO into the boxes, sets their enabled
' state and subscribes HandleFocusAndUpdate. Pressing Enter in either code box asks
' UtilService.ValidaCodigoPostal for the matching row and fills the blanks from it. The picker
' button receives its choice through UpdatePostalCode. ValidaCodPostal rebuilds CodPostal from the
' boxes and accepts it only when the lookup yields a positive Id. Each edit path calls
' _onIsDirtyChanged when one was given.
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.GLOBAL_
Imports InovarMais.Core.Extensions

Public Class ucCodPostal
    Inherits InovarMais.Core.Web.UserControlBase

    Private Sub Init(podeEditar As Boolean, podeCriarCodPostal As Boolean, onIsDirtyChanged As Action)

        _podeCriarCodPostal = podeCriarCodPostal

        _onIsDirtyChanged = onIsDirtyChanged

        txtCodPostal4.Text = CodPostal.CP4
        txtCodPostal3.Text = CodPostal.CP3
        txtLocalidade.Text = CodPostal.Localidade

        txtCodPostal4.Enabled = podeEditar
        txtCodPostal3.Enabled = podeEditar
        txtLocalidade.Enabled = False
        txtLocalidade.ReadOnly = True
        btnCodigoPostal.Enabled = podeEditar

        AddHandler FocusAndUpdate, AddressOf HandleFocusAndUpdate
    End Sub

    Public Sub Populate(cp4 As String, cp3 As String, localidade As String, podeEditar As Boolean, podeCriar As Boolean, onIsDirtyChanged As Action)
        CodPostal = New DTOCodigoPostal(cp3, cp4, localidade)
        Init(podeEditar, podeCriar, onIsDirtyChanged)
    End Sub

    Public Sub Populate(idCodigoPostal As Integer, podeEditar As Boolean, podeCriar As Boolean, onIsDirtyChanged As Action)
        ' The DTO comes from the service lookup, and its Id is then overwritten with the argument
        ' as passed.
        CodPostal = _sUtil.DaDadosCodigoPostal(_sUtil.TryGetValue(Of Integer)(idCodigoPostal, 0))
        CodPostal.Id = idCodigoPostal
        Init(podeEditar, podeCriar, onIsDirtyChanged)
    End Sub

    Public Sub Populate(idCodigoPostal As Integer, cp4 As String, cp3 As String, localidade As String, podeEditar As Boolean, podeCriar As Boolean, onIsDirtyChanged As Action)
        CodPostal = New DTOCodigoPostal(cp3, cp4, localidade)
        CodPostal.Id = idCodigoPostal
        Init(podeEditar, podeCriar, onIsDirtyChanged)
    End Sub

    Public CodPostal As DTOCodigoPostal

    ''' <summary>
    ''' Returned as the message of a failed format check in ValidaFormatoCodPostal. It is public, so
    ''' callers can replace the text.
    ''' </summary>
    Public msgValidacaoFormatoCodPostal As String = " (devem ser compostos por 4 mais 3 dígitos)"

    Private _sUtil As New UtilService
    Private _podeCriarCodPostal As Boolean
    Private Sub txtCodPostal4_EnterKeyDown(objSender As Object, objArgs As Gizmox.WebGUI.Forms.KeyEventArgs) Handles txtCodPostal4.EnterKeyDown
        ' Raising the event first clears the three-digit part and the locality and moves focus
        ' through the handler added in Init. Any outside subscribers run at the same moment.
        ' PreencheCp4 then refills the cleared boxes from the lookup.
        RaiseEvent FocusAndUpdate(Me, EventArgs.Empty)
        PreencheCp4()
        If _onIsDirtyChanged IsNot Nothing Then
            _onIsDirtyChanged()
        End If
    End Sub
    Private Sub txtCodPostal3_EnterKeyDown(objSender As Object, objArgs As Gizmox.WebGUI.Forms.KeyEventArgs) Handles txtCodPostal3.EnterKeyDown
        PreencheCp3()
        If _onIsDirtyChanged IsNot Nothing Then
            _onIsDirtyChanged()
        End If
    End Sub

    Public Event FocusAndUpdate As EventHandler

    Private Sub HandleFocusAndUpdate(sender As Object, e As EventArgs)
        txtCodPostal3.Focus()
        Me.txtCodPostal3.Text = ""
        Me.txtLocalidade.Text = ""
    End Sub

    Private Sub PreencheCp4()
        ' (1333-228)
        ' * Preenchimento automático CP3 e localidade 
        Me.txtCodPostal3.Text = ""
        Me.txtLocalidade.Text = ""

        Dim MyListaCP As List(Of String) = _sUtil.ValidaCodigoPostal(Me.txtCodPostal4.Text, txtCodPostal3.Text, txtLocalidade.Text)
        If MyListaCP.Count Then
            Me.txtCodPostal3.Text = MyListaCP(2)
            Me.txtLocalidade.Text = MyListaCP(3)
            txtCodPostal3.Focus()
        End If
    End Sub

    Private Sub PreencheCp3()
        ' (1333-228)
        ' * Preenchimento automático CP3 e localidade 
        Me.txtLocalidade.Text = ""
        Dim MyListaCP As List(Of String) = _sUtil.ValidaCodigoPostal(Me.txtCodPostal4.Text, txtCodPostal3.Text, txtLocalidade.Text)
        If MyListaCP.Count Then
            Me.txtLocalidade.Text = MyListaCP(3)
        End If
    End Sub

    Private Function DaCodigoPostalMISI() As List(Of String)
        Return _sUtil.ValidaCodigoPostal(Me.txtCodPostal4.Text, txtCodPostal3.Text, txtLocalidade.Text)
    End Function

    Public Function ValidaCodPostal() As ValidationResult
        If Vars.SingularCases.IgnoraValidacaoCodigoPostal() Then
            Return ValidationResult.ValidResult()
        End If

        Dim codPostal4Preenchido As Boolean = Not String.IsNullOrWhiteSpace(txtCodPostal4.Text)
        Dim codPostalPreenchido As Boolean = Not String.IsNullOrWhiteSpace(txtCodPostal3.Text)

        ' se não preencher nenhum dos códigos postais, então não é validado
        If (Not (codPostal4Preenchido OrElse codPostalPreenchido)) Then
            Return ValidationResult.ValidResult()
        End If

        Dim vr1 = ValidaFormatoCodPostal()

        ' A format failure, for example "1000" with a blank second part, rebuilds CodPostal with
        ' an empty locality and Id 0. It returns the format message.
        If (Not vr1.IsValid) Then
            Me.txtLocalidade.Text = ""
            CodPostal = New DTOCodigoPostal(txtCodPostal3.Text, txtCodPostal4.Text, "")
            CodPostal.Id = 0
            Return vr1
        End If

        ' (1333-228)
        ' * Preenchimento automático CP3 e localidade 
        Dim codigoPostalMisiList As List(Of String) = DaCodigoPostalMISI()
        If codigoPostalMisiList.Count > 3 Then txtLocalidade.Text = codigoPostalMisiList(3)
        CodPostal = New DTOCodigoPostal(txtCodPostal3.Text, txtCodPostal4.Text, txtLocalidade.Text)
        ' Index 0 of the lookup row is read as the Id, with 0 as the default argument. An empty
        ' list gives 0. If the row's first item is "57", Id becomes 57 and the code counts as
        ' valid.
        CodPostal.Id = If(codigoPostalMisiList.Count > 0, Utils.CInteger(codigoPostalMisiList(0), 0), 0)
        Dim codPostalValido As Boolean = CodPostal.Id > 0

        If ((codPostal4Preenchido OrElse codPostalPreenchido) AndAlso (codPostalValido)) Then
            Return ValidationResult.ValidResult()
        End If
        ' With no positive Id, the locality and Id are reset, and the result is invalid with an
        ' empty message.
        txtLocalidade.Text = ""
        CodPostal.Localidade = ""
        CodPostal.Id = 0
        Return ValidationResult.NotValidResult("")

    End Function
    Public Function ValidaFormatoCodPostal() As ValidationResult
        If (_sUtil.ValidaFormatoCodigoPostal(txtCodPostal4.Text, txtCodPostal3.Text).IsValid) Then
            Return ValidationResult.ValidResult()
        End If
        Return ValidationResult.NotValidResult(msgValidacaoFormatoCodPostal)
    End Function

    Private _onIsDirtyChanged As Action

    Private Sub btnCodigoPostal_Click(sender As Object, e As EventArgs) Handles btnCodigoPostal.Click
        ' The dialog opens with the current box values. Its EscolheuCodigoPostal event feeds
        ' UpdatePostalCode while the form is shown, before Using disposes it.
        Using form As New JLocalidades
            form.ValorCP4 = txtCodPostal4.Text
            form.ValorCP3 = txtCodPostal3.Text
            form.ValorLocalidade = txtLocalidade.Text
            AddHandler form.EscolheuCodigoPostal, AddressOf UpdatePostalCode
            form.PopulateForm(_podeCriarCodPostal)
            form.ShowDialog()
        End Using
    End Sub

    Private Sub UpdatePostalCode(id As Integer, cp4 As Integer, cp3 As String, localidade As String)
        ' The numeric four-digit part is turned into text by assignment. The new DTO takes its Id
        ' from the dialog's selection.
        txtCodPostal4.Text = cp4
        txtCodPostal3.Text = cp3
        txtLocalidade.Text = localidade
        CodPostal = New DTOCodigoPostal(cp3, cp4, localidade)
        CodPostal.Id = id
        If _onIsDirtyChanged IsNot Nothing Then
            _onIsDirtyChanged()
        End If
    End Sub

End Class
