' Offers three column-layout choices before printing, reports an error when none is selected, and
' copies the choice into the shared PrePrintDTO.
Imports System.Collections.Generic

Public Class PreImpressao_Faltas_NotaExame
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim result As New System.Collections.Generic.List(Of String)

        ' All three unchecked yields one error message; an empty list means no problem was found.
        If Not rbtnFJFICF.Checked AndAlso Not rbtnNExCF.Checked AndAlso Not rbtPF.Checked Then
            result.Add("Tem que selecionar que estrutura das colunas pertende na impressão.")
        End If

        Return result
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' True whenever rbtnFJFICF is not the checked option, so both rbtnNExCF and rbtPF set it.
        opcoes.NotaExame_ClassificacaoFinal = Not rbtnFJFICF.Checked
        opcoes.ColunaPF = rbtPF.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub


End Class
