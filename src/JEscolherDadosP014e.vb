' Lets the user choose one of three print types plus an independent modules flag, and returns the
' choice through a callback. The CheckedChanged handlers keep at most one type checked. The print
' button rejects an empty choice, closes the form, then passes the four states to PodeImprimir.
Partial Public Class JEscolherDadosP014e
    ''' <summary>
    ''' Receives, in order: normal, below threshold, at or above threshold, and the modules flag.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, Boolean)

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Dispose()
        Close()
    End Sub

    ''' <summary>
    ''' With LimiteAssiduidade 90 the labels read "Assiduidade &lt; 90% e sem avaliação" and
    ''' "Assiduidade &gt;= 90% e sem avaliação".
    ''' </summary>
    Public Sub PopulateForm(LimiteAssiduidade As Double)

        'checkbox1
        CkbMenos90.Text = "Assiduidade < " & LimiteAssiduidade & "% e sem avaliação"
        'checkbox2

        ckbMaior90.Text = "Assiduidade >= " & LimiteAssiduidade & "% e sem avaliação"


    End Sub

    Private Sub CkbNormal_CheckedChanged(sender As Object, e As EventArgs) Handles CkbNormal.CheckedChanged
        ' Clearing the other boxes re-fires their handlers, which act only when a box becomes
        ' checked, so no loop occurs.
        If CkbNormal.Checked = True Then
            CkbMenos90.Checked = False
            ckbMaior90.Checked = False

        End If
    End Sub

    Private Sub CkbMenos90_CheckedChanged(sender As Object, e As EventArgs) Handles CkbMenos90.CheckedChanged
        If CkbMenos90.Checked = True Then
            CkbNormal.Checked = False
            ckbMaior90.Checked = False
        End If
    End Sub

    Private Sub ckbMaior90_CheckedChanged(sender As Object, e As EventArgs) Handles ckbMaior90.CheckedChanged
        If ckbMaior90.Checked = True Then
            CkbNormal.Checked = False
            CkbMenos90.Checked = False

        End If
    End Sub

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

        ' The modules flag alone does not count as a choice.
        If CkbNormal.Checked = False And CkbMenos90.Checked = False And ckbMaior90.Checked = False Then
            MyMsg.W("Não indicou o tipo de impressão", "Impressões")
            Exit Sub
        End If

        Me.Dispose()
        Me.Close()

        If PodeImprimir IsNot Nothing Then PodeImprimir(CkbNormal.Checked, CkbMenos90.Checked, ckbMaior90.Checked, chkModulosSitX.Checked)
    End Sub


End Class
