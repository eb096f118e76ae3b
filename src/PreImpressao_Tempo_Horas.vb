' Options panel that asks how time is shown before printing. BadDataOn returns an error message
' when neither radio button is selected. Print then records on the shared options object whether
' the start/end format was chosen.
Imports System.Collections.Generic
Public Partial Class PreImpressao_Tempo_Horas
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the WebGUI Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim res As New List(Of String)
        If Not rbtInicioTermo.Checked AndAlso Not rbtTempo.Checked Then
            res.Add("Tem que selecionar o formato do tempo.")
        End If
        Return res
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Only rbtInicioTermo is read, so any other state, including neither option selected,
        ' stores False.
        opcoes.HoraInicioHoraTermo = rbtInicioTermo.Checked
    End Sub


    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
