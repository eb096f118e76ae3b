' Administration window that lists manuals from ListaManuais.csv through the gck1 control and lets
' their custom keywords be edited and saved. Editing one manual opens a
' JEditarCustomKeywordsDoManual dialog. That dialog's GravouKeywords is routed to ActualizaManual,
' which refreshes the manual in gck1 and raises this form's own GravouKeywords so the opener can
' reload. Unsaved changes are tracked by a WarningOnDirty helper attached to btGravar.
Imports ManuaisAjuda.Manuais

Public Class JGerirCustomKeywordsMA
    Inherits InovarMais.Core.Web.FormBase

    Public Event GravouKeywords()

    Dim dirtyWarning As New WarningOnDirty
    Dim csvPath As String

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        gck1.SetCustomTemplate(Me.CustomTemplate, "TemporarioNovoStyle", "TemporarioLegendasLeft LegendasBold7", "LblAviso", _
        "BtPesquisar", "BtLimpar", InovarAlunos.EmbeddedResources.MyResources.GetIcon(InovarAlunos.EmbeddedResources.MyResourcesIcons._48))

        csvPath = Utils.GetPhysicalWebPath(Me) + "Manuais\ListaManuais.csv"

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub JGerirCustomKeywordsMA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        dirtyWarning.SetWarningControl(btGravar, True)
        dirtyWarning.SetControlsToHandlerWhenDirty(Me)

    End Sub

    Public Sub PopulateForm()

        ' Dirty tracking is paused during loading, so filling the grid from the CSV is not seen as
        ' an edit.
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()
        dirtyWarning.SetWarningCostumeTemplate("AlertGravarGrande")

        gck1.PopulateForm(csvPath)

        ' The save button is shown only when gck1 reports that saving is allowed.
        btGravar.Visible = gck1.CanSave

        dirtyWarning.SetWarningsToEnableTo(True)

    End Sub

    Private Sub btGravar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btGravar.Click

        dirtyWarning.IsInEditMode = Not gck1.Gravar()
        ' Raised after every save attempt, whatever Gravar returned.
        RaiseEvent GravouKeywords()

    End Sub

    Private Sub gck1_EditarManual(ByVal manual As Manual, ByVal sugestoes As System.Collections.Generic.IEnumerable(Of String)) Handles gck1.EditarManual

        Dim jeck As New JEditarCustomKeywordsDoManual()

        jeck.PopulateForm(manual, sugestoes)

        AddHandler jeck.GravouKeywords, AddressOf ActualizaManual

        jeck.ShowDialog()

    End Sub

    Private Sub ActualizaManual(ByVal manual As Manual)
        gck1.ActualizaManual(manual)
        RaiseEvent GravouKeywords()
    End Sub

    ''' <summary>
    ''' Bound to both Disposed and FormClosing, so subscribers are released as soon as the form
    ''' closes.
    ''' </summary>
    Private Sub JGerirCustomKeywordsMA_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed, Me.FormClosing

        Me.DisposeHandlers()

    End Sub

#Region "Dispose Handlers"

    Private Sub DisposeHandlers()
        If Not GravouKeywordsEvent Is Nothing Then
            For Each d As [Delegate] In GravouKeywordsEvent.GetInvocationList
                RemoveHandler GravouKeywords, DirectCast(d, GravouKeywordsEventHandler)
            Next
        End If
    End Sub

#End Region

End Class
