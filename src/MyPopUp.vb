Imports InovarServices.AcessoMenusAlunos
Imports Gizmox.WebGUI.Forms

Public Class MyPopUp : Inherits InovarMais.Core.Web.FormBase

    Implements InovarMais.Core.Bus.IHandle(Of MsgToDismiss)

    Private Const BORDER_SIZE As Integer = 10

    Private pWhenClose As Action
    Private pWhenSave As Action
    Private pCloseUIAfterInvokeSave As Boolean
    Private pCloseUIAfterInvokeClose As Boolean
    Private pCanCloseMe As Boolean
    Private dirtyByWarning As WarningOnDirty = New WarningOnDirty()

    ''' <summary>
    ''' Hosts container inside a 10-pixel border, with room for btnSave below it.
    ''' </summary>
    Public Sub New(container As UserControl)
        InitializeComponent()

        If Not IsInDesignMode Then
            ' For example, a 300x200 container with a 25-high btnSave gives 320x245; the button's
            ' height is reserved even while it is hidden.
            Me.Size = New Drawing.Size(BORDER_SIZE + container.Width + BORDER_SIZE, 10 + container.Height + BORDER_SIZE + btnSave.Height)

            Me.Controls.Add(container)
            container.Location = New Drawing.Point(BORDER_SIZE, BORDER_SIZE)


            Me.Update()

            ' Every MyPopUp registers for MsgToDismiss; React dismisses it, and Identity exposes
            ' the session id.
            Bus.Register(Of MsgToDismiss)(Me)
            ' Runs after the container is added, so it is already a child of Me when watching
            ' starts.
            Me.InitialiseWatchingToDirty()
        End If

    End Sub

    Public Sub SetTitle(title As String)
        Me.Text = title.ToUpper.Trim()
    End Sub


    Public Sub SetCloseAction()
        SetCloseAction(AddressOf Dismiss)
    End Sub

    Public Sub SetCloseAction(whenClose As Action, Optional closeAfterInvokeClose As Boolean = False)
        pWhenClose = whenClose
        ' Without a close action, FormClosing cancels every close attempt.
        pCanCloseMe = whenClose IsNot Nothing
        pCloseUIAfterInvokeClose = closeAfterInvokeClose
    End Sub

    Public Sub SetSaveAction(whenSave As Action, Optional closeAfterInvokeSave As Boolean = False)
        pWhenSave = whenSave
        btnSave.Visible = whenSave IsNot Nothing
        pCloseUIAfterInvokeSave = closeAfterInvokeSave
    End Sub

    Public Sub SetPermissoes(confp As ConfiguracaoDeAcesso)
        ' Both this and SetSaveAction set btnSave.Visible, so the later call wins; a visible
        ' button without a save action does nothing.
        btnSave.Visible = Not confp.SoLeitura
    End Sub


    Public Sub Dismiss()
        ' Removed first so Close, also reached from inside FormClosing, does not run the handler
        ' again.
        RemoveHandler Me.FormClosing, AddressOf MyPopUp_FormClosing

        pWhenClose = Nothing
        pWhenSave = Nothing

        Me.DisposeChildren()
        Me.Close()
        Me.Dispose()
    End Sub

    ReadOnly Property Identity As String Implements InovarMais.Core.Bus.IHandle(Of MsgToDismiss).Identity
        Get
            Return Me.SessionId
        End Get
    End Property

    Public Sub React(message As MsgToDismiss) Implements InovarMais.Core.Bus.IHandle(Of MsgToDismiss).React
        Me.Dismiss()
    End Sub

    Public Function IsDirty() As Boolean
        If dirtyByWarning Is Nothing Then
            Return False
        Else
            Return dirtyByWarning.IsInEditMode
        End If
    End Function

    Public Sub SetWarningsToEnableTo(status As Boolean)
        dirtyByWarning.SetWarningsToEnableTo(status)
    End Sub

    Public Sub SetIsInEditMode(inEditMode As Boolean)
        dirtyByWarning.IsInEditMode = inEditMode
    End Sub


#Region "EVENTOS - de fecho e botão gravar"

    Private Sub MyPopUp_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not pCanCloseMe OrElse pWhenClose Is Nothing Then
            e.Cancel = True
            Return
        End If

        ' The close action runs before the decision; the form only closes here when
        ' closeAfterInvokeClose is True.
        pWhenClose()

        If pCloseUIAfterInvokeClose Then
            'esta opção também tem de acontecer à cabeça pois, por exemplo, para os popUps na área de dossiers
            'que implementam a opção de confirmar hora dirty. Assim, a da janela que é apresentada com esta informação,
            'quando se tentar fechar o painel, esta estará implementada sob a forma de um popUp à parte...

            'para além desta actualização, apercebi-me que há ainda o problema que os próprios utilizadores colocam,
            'quando abrem varios dossiers normais fazendo alterações e gravando após cada uma delas. Assim, a formação
            'de erros acontece porque as tabelas de queries são notificadas e as caixas de pesquisa repostas com itens
            'eliminados; quando o utilizador selecciona um destes itens na caixa de pesquisa, o aplicativo assume
            'que o popUp é dirty e não liberta a memória por acção do Dismiss().
            Me.Dismiss()
        Else
            e.Cancel = True    'o popUp não fecha automaticamente (como seria suposto); cabe ao developer defini-lo
        End If
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If pWhenSave IsNot Nothing Then
            pWhenSave()

            ' Without closeAfterInvokeSave the popup stays open after saving.
            If pCloseUIAfterInvokeSave Then
                Me.Dismiss()
            End If
        End If
    End Sub

#End Region

    Private Sub InitialiseWatchingToDirty()
        dirtyByWarning.SetControlsToHandlerWhenDirty({Me})
        dirtyByWarning.SetWarningControl(btnSave, True)
    End Sub

    Class MsgToDismiss : Inherits InovarMais.Core.Bus.MessageBase
        Public Sub New(source As String)
            MyBase.New(source)
        End Sub
    End Class

End Class
