''' <summary>
''' Pre-print option whose Print copies the Checked state of cbxAgrupa into
''' PrePrintDTO.AgrupaPorEscola; it reports no bad data and OpcionalMethod does nothing.
''' </summary>
Public Class PreImpressao_AgrupaPorEscola
    Implements ImPrePrintable

    Public Enum ElementosReuniao
        Nenhum = 1
        Presidente = 2
        PresidenteSecretario = 3

    End Enum
    ''' <summary>
    ''' Builds a new empty list on every call, so this option never adds validation messages.
    ''' </summary>
    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.AgrupaPorEscola = cbxAgrupa.Checked
    End Sub


    Private Sub PreImpressao_Cargos_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub


End Class
