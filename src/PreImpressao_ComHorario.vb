''' <summary>
''' Implements ImPrePrintable for the timetable option. BadDataOn returns one message when neither
''' rbtnSemHorario nor rbtnComHorario is checked. Print writes rbtnComHorario.Checked into
''' ComHorario.
''' </summary>
Public Class PreImpressao_ComHorario
    Implements ImPrePrintable

#Region "Public Methods"

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim badData As New List(Of String)
        If (Not Me.rbtnSemHorario.Checked AndAlso Not Me.rbtnComHorario.Checked) Then
            badData.Add("Tem que selecionar se pretende imprimir com ou sem horário.")
        End If

        Return badData
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' If both buttons are unchecked, False is written here; BadDataOn reports that case.
        opcoes.ComHorario = rbtnComHorario.Checked
    End Sub

#End Region

#Region "IGA Beta"
    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
#End Region

End Class
