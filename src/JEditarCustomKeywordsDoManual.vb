' Dialog that edits the custom keywords of a single manual by hosting the eck1 control and
' tracking unsaved changes with a WarningOnDirty helper. The caller runs PopulateForm before
' showing it. When eck1 reports a save, the form relays GravouKeywords, closes, disposes itself
' and drops all of its subscribers.
Imports ManuaisAjuda.Manuais

Public Class JEditarCustomKeywordsDoManual
    Inherits InovarMais.Core.Web.FormBase

    Dim dirtyWarning As New WarningOnDirty

    Public Event GravouKeywords(ByVal manual As Manual)

    Public Sub New()

        ' This call is required by the Web Form Designer.
        InitializeComponent()

        eck1.SetCustomTemplate(Me.CustomTemplate, _
        "TemporarioLegendas", "LblAviso", "TemporarioTextBox", _
        "TemporarioComboBox", "TemporarioListBox", _
        "BtAdicionar_Style", "BtApagar_Style")

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub JEditarCustomKeywordsDoManual_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        dirtyWarning.SetWarningControl(btGravar, True)
        dirtyWarning.SetControlsToHandlerWhenDirty(Me)

    End Sub

    Public Sub PopulateForm(ByVal manual As Manual, Optional ByVal sugestoes As IEnumerable(Of String) = Nothing)

        ' Warnings are switched off while eck1 fills its fields, so loading the manual does not
        ' count as an edit; they are switched back on at the end.
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()
        dirtyWarning.SetWarningCostumeTemplate("AlertGravarGrande")

        eck1.PopulateForm(manual, sugestoes)

        Me.Text = eck1.Text

        dirtyWarning.SetWarningsToEnableTo(True)

    End Sub

    Private Sub btGravar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btGravar.Click

        ' Edit mode stays on when Gravar returns False, so the unsaved-changes warning remains
        ' visible.
        dirtyWarning.IsInEditMode = Not eck1.Gravar()

    End Sub

    Private Sub eck1_AlterouKeywords() Handles eck1.AlterouKeywords
        dirtyWarning.IsInEditMode = True
    End Sub

    Private Sub eck1_GravouKeywords(ByVal manual As Manual) Handles eck1.GravouKeywords
        RaiseEvent GravouKeywords(manual)

        Me.Close()
        Me.Dispose()

        Me.DisposeHandlers()
    End Sub

#Region "Dispose Handlers"

    ''' <summary>
    ''' Removes every delegate attached to GravouKeywords, so the disposed form keeps no references
    ''' to its subscribers.
    ''' </summary>
    Private Sub DisposeHandlers()
        If Not GravouKeywordsEvent Is Nothing Then
            For Each d As [Delegate] In GravouKeywordsEvent.GetInvocationList
                RemoveHandler GravouKeywords, DirectCast(d, GravouKeywordsEventHandler)
            Next
        End If
    End Sub

#End Region

End Class
