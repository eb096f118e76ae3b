' Copies two Excel export choices into the shared PrePrintDTO. There is nothing to validate, so
' BadDataOn always returns an empty list.
Imports System.Collections.Generic
Imports Gizmox.WebGUI.Forms

Public Class PreImpressao_ExcelSepararPorNivelEnsino
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Anything but Yes checked, including nothing checked, stores False.
        opcoes.ExcelSepararPorNivelEnsino = rbtnSim.Checked
        opcoes.ExcelSemFormatacao = ckbExcelSemFormatacao.Checked
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
