' Shows every profile from the application state as a grid row with a tick-box column, and turns
' the ticked rows into the profile list for printing. BadDataOn rebuilds ListaPerfis from the grid
' and returns an error message when nothing is ticked. Print only copies that list into the
' options object, so BadDataOn must run first or Print sends the previous selection.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common.Resources
Imports InovarMais.Core.Web
Imports InovarMais.Core
Imports InovarDal

Public Class PreImpressao_Perfis
    Inherits UserControl
    Implements ImPrePrintable

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public ListaPerfis As List(Of String) = New List(Of String)

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        ' The list is replaced on each call, so rows unticked since the last call drop out.
        Dim rv As New List(Of String) : ListaPerfis = New List(Of String)
        For Each linha As DataGridViewRow In DGConfig.Rows
            ' Cells with no value count as unticked instead of failing the Boolean conversion.
            If linha.Cells(1).Value IsNot Nothing AndAlso CType(linha.Cells(1).Value, Boolean) Then
                ListaPerfis.Add(CType(linha.Cells(0).Value, String))
            End If
        Next

        If ListaPerfis.Count = 0 Then rv.Add("Tem que selecionar pelo menos um perfil.")

        Return rv
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Assigns the same list instance, so a later BadDataOn call does not change what the
        ' options object already holds.
        opcoes.PerfisAImprimir = ListaPerfis
    End Sub

    Private Sub PreImpressao_Perfis_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        For Each perfil As String In AcessoPorJanelaHelper.GetFromAppState().AcessoMenuVM.DaListaPerfis()
            DGConfig.Rows.Add(perfil, False)
        Next
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    ''' <summary>
    ''' Overwrites every row's tick with the header box's state, discarding individual choices in
    ''' both directions.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        Dim select_all As Boolean = Me.CheckBox1.Checked
        For Each linha As DataGridViewRow In DGConfig.Rows
            linha.Cells(1).Value = select_all
        Next
    End Sub
End Class
