' A yes/no radio pair decides whether consents are shown in the print. Load defaults to no,
' BadDataOn reports an error naming the group box when neither button is checked, and Print copies
' the yes state into the shared PrePrintDTO.
Partial Public Class PreImpressao_MostraConsentimentos
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn

        Dim erros As New List(Of String)

        If Not rbtnNao.Checked AndAlso Not rbtnSim.Checked Then
            erros.Add(String.Format("Tem que selecionar uma opção para '{0}'.", gbTitulo.Text))
        End If
        Return erros
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Only rbtnSim is read, so choosing no, or choosing nothing, writes False.
        opcoes.MostraConsentimentos = rbtnSim.Checked
    End Sub


    Private Sub PreImpressao_Cargos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Falls back to no only when neither button is checked, so an earlier choice is kept.
        If Not rbtnSim.Checked AndAlso Not rbtnNao.Checked Then
            rbtnNao.Checked = True
        End If
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub

End Class
