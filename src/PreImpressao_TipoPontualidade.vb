' Options panel for choosing which punctuality summary types to print. BadDataOn rejects the case
' where no checkbox is ticked. Print turns the ticked checkboxes into a list of integer keys on
' the options object.
Imports System.Collections.Generic
Public Class PreImpressao_TipoPontualidade
    Implements ImPrePrintable

    Public Sub New()

        ' This call is required by the WebGUI Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim res As New List(Of String)
        If Not chkFH.Checked AndAlso Not chkFHE.Checked AndAlso Not chkDH.Checked Then
            res.Add("Tem que selecionar pelo menos um tipo de pontualidade.")
        End If
        Return res
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' A new list replaces any earlier one, so repeated Print calls never accumulate keys. Keys
        ' are added in the order 1, 2, 3, so ticking chkFH and chkDH gives [1, 3], and ticking
        ' nothing gives an empty list.
        opcoes.PK_TipoSumarioPontualidade = New List(Of Integer)

        If chkFH.Checked Then
            opcoes.PK_TipoSumarioPontualidade.Add(1)
        End If
        If chkFHE.Checked Then
            opcoes.PK_TipoSumarioPontualidade.Add(2)
        End If
        If chkDH.Checked Then
            opcoes.PK_TipoSumarioPontualidade.Add(3)
        End If
    End Sub


    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
