''' <summary>
''' Supplies the ConsiderarFaltasRecuperadas print option from the rbtnSim button, and validation
''' never reports errors. The caller can preset the control through OpcionalMethod: a String first
''' element becomes the group box caption, and a Boolean second element sets rbtnSim, but only when
''' exactly two elements are passed. Elements of other types are ignored.
''' </summary>
Public Class PreImpressao_ConsiderarFaltasRecuperadas
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the WebGUI Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lstErros As New List(Of String)

        Return lstErros
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ConsiderarFaltasRecuperadas = rbtnSim.Checked
    End Sub

    Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        If Not param Is Nothing AndAlso param.Length <> 0 Then
            If param(0).GetType() Is GetType(String) Then grpRecuperacaoFaltas.Text = param(0)
            If param.Length = 2 AndAlso param(1).GetType Is GetType(Boolean) Then rbtnSim.Checked = param(1)
        End If
    End Sub

End Class
