' A yes/no pre-print option that sets DadosEEPreenchidos. On load, rbtnNao is checked when neither
' button is, so the panel starts at "no". BadDataOn reports a message naming gbTitulo's caption
' only when neither button is checked. Print sets the flag true only when rbtnSim is checked, so
' every other state yields false. OpcionalMethod ignores its parameters.
Partial Public Class PreImpressao_EEPrePreenchido
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim badData As New List(Of String)
        If Me.rbtnNao.Checked = False AndAlso Me.rbtnSim.Checked = False Then
            badData.Add(String.Format("Tem que selecionar uma opção para '{0}'.", Me.gbTitulo.Text))
        End If

        Return badData
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.DadosEEPreenchidos = Me.rbtnSim.Checked
    End Sub

    Private Sub PreImpressao_Cargos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.rbtnSim.Checked = False AndAlso Me.rbtnNao.Checked = False Then
            Me.rbtnNao.Checked = True
        End If
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
