' Copies a yes/no radio choice into the print options, setting ModulosComNotas to true only when
' rbtnSim is checked. BadDataOn always returns an empty list.
Imports Gizmox.WebGUI.Forms

Public Class PreImpressao_ModulosComNotas
    Implements ImPrePrintable

#Region "Validar Dados Obrigatórios"

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn

        Return New Generic.List(Of String)
    End Function

#End Region

#Region "FillOptionsArray"

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ModulosComNotas = rbtnSim.Checked
    End Sub

#End Region

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
