' Holds a reference date for printing, which defaults to the current moment on load. BadDataOn
' rejects dates outside the active school year stored in the session, and Print copies the picked
' value into the options. An optional first parameter retitles the group box.
Imports InovarMais.Core.Extensions

Partial Public Class PreImpressao_Data
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim erros As New List(Of String)

        With SessionHelper.GetFromSession
            ' Only the date part is compared, so the time of day set from Now() plays no role.
            If Not dtpData.Value.Date.IsBetween(.AnoLectivo.Inicio1PGlobal, .AnoLectivo.Fim3PGlobal) Then
                erros.Add("A data não pode estar fora do alcance do ano letivo ativo.")
            End If
        End With

        Return erros
    End Function
    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.Data = dtpData.Value
    End Sub

    Private Sub PreImpressao_Data_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dtpData.Value = Now()
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
        If Not param Is Nothing AndAlso param.Length <> 0 Then
            GroupBox2.Text = param(0)
        End If
    End Sub

End Class
