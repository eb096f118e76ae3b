''' <summary>
''' Asks for the minimum hours a day needed for the meal allowance, starting from the default value
''' of a new PrePrintDTO. BadDataOn rejects values outside 1 to 24, for example 0 or 25. Print then
''' copies the value into the options.
''' </summary>
Public Class PreImpressao_HorasParaSubsidio
    Implements ImPrePrintable

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Dim ret As New List(Of String)

        If Me.nudHoras.Value <= 0 OrElse Me.nudHoras.Value > 24 Then
            ret.Add("Valor inválido para o número de horas.")
        End If

        Return ret
    End Function

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.HorasMinimasParaSubsidioAlimentacao = Me.nudHoras.Value
    End Sub

    Private Sub PreImpressao_Cargos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.nudHoras.Value = (New PrePrintDTO).HorasMinimasParaSubsidioAlimentacao
    End Sub
End Class
