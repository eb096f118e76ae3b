''' <summary>
''' A pre-print option control for the PrePrintDTO's NEE flag. Print writes False when rbtNao is
''' checked and True when rbtSim is, and leaves NEE unchanged if neither is checked. On load, rbtSim
''' is preselected when the application config's PermiteImpressaoWord is False. BadDataOn always
''' returns an empty list.
''' </summary>
Public Class PreImpressao_NEE
Implements ImPrePrintable

#Region "Methods"

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn

        Return New List(Of String)

    End Function

#End Region

#Region "Methods"

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

        If rbtNao.Checked = True Then
            opcoes.NEE = False
        ElseIf rbtSim.Checked = True Then
            opcoes.NEE = True
        End If

    End Sub

#End Region

    Private Sub PreImpressao_PDF_DOC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not ApplicationHelper.GetFromApplication().Config.PermiteImpressaoWord Then
            rbtSim.Checked = True
            rbtNao.Checked = False
        End If

    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        'NOTHING
    End Sub

End Class
