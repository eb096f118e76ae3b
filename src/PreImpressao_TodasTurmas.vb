''' <summary>
''' Pre-print option that PrePrint offers as Opcao.TodasTurmas: one check box, unchecked at first, whose
''' state goes to PrePrintDTO.TodosTurmas.
''' </summary>
Public Class PreImpressao_TodasTurmas
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    Friend WithEvents ckbOpcao As New Gizmox.WebGUI.Forms.CheckBox With {.AutoSize = True, .Location = New Point(5, 4), .Text = "Todas as turmas"}

    Public Sub New()
        Me.Controls.Add(ckbOpcao)
        Me.Size = New Size(328, 30)
    End Sub

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.TodosTurmas = ckbOpcao.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
End Class
