' Search form for help manuals that passes the manuals folder, its CSV index and the list of
' applicable application areas to the pma1 control. Administrators also get a button that opens
' the keyword manager, and the search is rebuilt after each save made there.
Imports InovarMais.Core.Shared
Public Class JPesquisaManuaisAjuda
    Inherits InovarMais.Core.Web.FormBase

    Dim csvPath As String, manuaisPath As String

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        pma1.SetCustomTemplate(Me.CustomTemplate, "TemporarioLegendas", _
        "TemporarioNovoStyle", "TemporarioCheckBox", "BtPesquisar", "BtLimpar", "BtDescarregar")

        manuaisPath = Utils.GetPhysicalWebPath(Me) + "Manuais\"
        csvPath = manuaisPath + "ListaManuais.csv"

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub PopulateForm(Optional ByVal TextoPesquisaInicial As String = "")
        Dim s As SessionHelper = SessionHelper.GetFromSession()
        Dim listaAppItems As New List(Of AppItem)

        ' Auto is always included; Profissional and Matriculas are added only when the matching
        ' subsystem is present.
        listaAppItems.Add(AppItem.Auto)
        If InovarServices.SubSistema.TemProfissional(False) Then
            listaAppItems.Add(AppItem.Profissional)
        End If
        If InovarServices.SubSistema.TemRecorrente() Then
            listaAppItems.Add(AppItem.Matriculas)
        End If
        If s.User.E_Administrador() Then
            Me.btConfigurarCKW.Visible = True
        Else
            Me.btConfigurarCKW.Visible = False
        End If

        ' Forces pma1 to reload the list instead of reusing what it already holds.
        Me.pma1._NeedRefresh = True
        pma1.PopulateForm(csvPath, manuaisPath, listaAppItems, , TextoPesquisaInicial)
    End Sub


    Private Sub btConfigurarCKW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConfigurarCKW.Click
        Dim tela As New JGerirCustomKeywordsMA()
        AddHandler tela.GravouKeywords, AddressOf ov
        tela.PopulateForm()
        tela.ShowDialog()
    End Sub

    ''' <summary>
    ''' Repopulates with the default empty search text after keywords are saved.
    ''' </summary>
    Private Sub ov()
        Me.PopulateForm()
    End Sub

End Class
