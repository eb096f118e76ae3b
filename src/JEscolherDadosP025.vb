''' <summary>
''' Asks whether to print every class (or only the selected one) and whether to print in Excel;
''' both answers are passed to PodeImprimir.
''' </summary>
Public Class JEscolherDadosP025

    ''' <summary>Arguments: all classes, print in Excel.</summary>
    Public PodeImprimir As Action(Of Boolean, Boolean)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub BtImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click
        Me.Dispose()
        Me.Close()
        If (Me.PodeImprimir IsNot Nothing) Then
            Me.PodeImprimir(Me.chkTodasTurmas.Checked, Me.chkExcel.Checked)
        End If
    End Sub

End Class
