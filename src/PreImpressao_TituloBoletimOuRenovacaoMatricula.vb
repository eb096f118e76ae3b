' Chooses whether the printout is titled as a report card or as an enrolment renewal. BadDataOn
' returns a message until one of the two radio buttons is checked, and Print records the choice.
Imports System.Collections.Generic
Imports InovarMais.Core.Entities
Imports Gizmox.WebGUI.Forms

Public Class PreImpressao_TituloBoletimOuRenovacaoMatricula
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lst As New List(Of String)
        If Not rbtBoletim.Checked AndAlso Not rbtRenovacao.Checked Then
            lst.Add("Tem que selecionar que título pretende para a impressão.")
        End If
        Return lst
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Only the Boletim state is stored, so False stands for renewal once validation has
        ' passed.
        opcoes.TituloBoletimMatricula = rbtBoletim.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
End Class
