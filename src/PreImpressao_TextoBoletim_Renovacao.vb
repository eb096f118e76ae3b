' Options panel for editable bulletin text that is printed above the content. On load, the box is
' prefilled from the application config, and the user may then change it. Print copies whatever
' the box holds into the options object. BadDataOn never reports errors.
Imports System.Collections.Generic
Public Class PreImpressao_TextoBoletim_Renovacao
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the WebGUI Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not DesignMode Then
        End If
    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.TextoBoletimRenovacao = txtComent.Text
    End Sub


    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub PreImpressao_TextoBoletim_Renovacao_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' If the config text is blank or only whitespace, the box keeps its designer text.
        If Not String.IsNullOrWhiteSpace(ApplicationHelper.GetFromApplication().Config.TextoTopoBoletim) Then
            txtComent.Text = ApplicationHelper.GetFromApplication().Config.TextoTopoBoletim
        End If
    End Sub
End Class
