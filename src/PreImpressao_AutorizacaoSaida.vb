''' <summary>
''' Collects whether a printout should include an exit-authorization area and which of its options
''' apply, then validates the choice and copies it into a PrePrintDTO through the ImPrePrintable
''' methods. The control loads collapsed to a fixed height. It grows back to its designed height,
''' showing the options group, only when the yes option is chosen.
''' </summary>
Public Class PreImpressao_AutorizacaoSaida
    Implements ImPrePrintable

    ''' <summary>
    ''' Designed height, captured on Load before collapsing, so that choosing yes can restore it.
    ''' </summary>
    Private totalHeight As Integer
    Private ReadOnly parcialHeight As Integer = 72

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lista As New List(Of String)

        ' If neither radio button is selected, the list gets exactly one message; an empty list
        ' means the input is valid.
        If (Not Me.rbtnNao.Checked) AndAlso (Not Me.rbtnSim.Checked) Then
            lista.Add("Tem que selecionar se pretende imprimir com área para autorização de saída.")
        End If

        Return lista
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' The checkbox states below are copied even when no is chosen, so consumers should test
        ' MostraAutorizacaoSaida first.
        opcoes.MostraAutorizacaoSaida = (Me.rbtnSim.Checked)
        opcoes.MostraAutorizacaoSaida_Acompanhado = Me.chkAcompanhado.Checked
        opcoes.MostraAutorizacaoSaida_Furos = Me.chkFuros.Checked
        opcoes.MostraAutorizacaoSaida_HoraAlmoco = Me.chkAlmoco.Checked
        opcoes.MostraAutorizacaoSaida_Intervalos = Me.chkIntervalos.Checked
        opcoes.MostraAutorizacaoSaida_Livre = Me.chkLivre.Checked
        opcoes.MostraAutorizacaoSaida_UltimoTempo = Me.chkUltimoTempo.Checked
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub PreImpressao_AutorizacaoSaida_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The full height must be saved before it is overwritten, or choosing yes could not
        ' restore it.
        totalHeight = MyBase.Height
        MyBase.Height = parcialHeight
    End Sub

    Private Sub rbtnSim_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnSim.CheckedChanged
        If rbtnSim.Checked Then
            MyBase.Height = totalHeight
            gbQuais.Visible = True
        End If
    End Sub

    Private Sub rbtnNao_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnNao.CheckedChanged
        If rbtnNao.Checked Then
            MyBase.Height = parcialHeight
            gbQuais.Visible = False
        End If
    End Sub
End Class
