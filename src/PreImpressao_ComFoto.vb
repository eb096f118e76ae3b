''' <summary>
''' Implements ImPrePrintable for the photo choice. Load preselects rbtSemFoto. BadDataOn returns
''' one message when neither radio button is checked. Print stores rbtComFoto.Checked in ComFoto.
''' </summary>
Public Class PreImpressao_ComFoto
    Implements ImPrePrintable

#Region "Public Methods"

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim badData As New List(Of String)
        ' Load checks rbtSemFoto, so this only fires if the selection is cleared after Load.
        If (Not Me.rbtComFoto.Checked() AndAlso Not Me.rbtSemFoto.Checked()) Then
            badData.Add("Tem que selecionar se a impressão do documento é com ou sem fotografia.")
        End If
        Return badData
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComFoto = Me.rbtComFoto.Checked
    End Sub

#End Region

    Private Sub PreImpressao_ComFoto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The default is without photo, so BadDataOn passes and Print writes False unless the user
        ' changes it.
        Me.rbtSemFoto.Checked = True
        Me.rbtComFoto.Checked = False
    End Sub

#Region "IGA Beta"
    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
#End Region

End Class
