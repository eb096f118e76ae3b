' Options panel for editable bulletin footer text. Print copies the box into the options object,
' and BadDataOn never reports errors. The box is prefilled from the configured footer text only
' when a caller invokes OpcionalMethod, so that call must come before Print for the config text to
' be used.
Imports System.Collections.Generic
Public Class PreImpressao_TextoRodapeBoletim_Renovacao
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the WebGUI Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not Me.DesignMode Then
        End If
    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.TextoRodaPEBoletimRenovacao = txtComent.Text
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
        ' The parameters are ignored, and a blank or whitespace config value leaves the current
        ' text unchanged.
        If Not String.IsNullOrWhiteSpace(ApplicationHelper.GetFromApplication().Config.TextoRodapeBoletimMatriculas) Then
            txtComent.Text = ApplicationHelper.GetFromApplication().Config.TextoRodapeBoletimMatriculas
        End If
    End Sub
End Class
