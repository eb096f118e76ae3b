' Lets the user pick the date for a schedule pre-print and checks it against the active school
' year in the session. On load, the picker takes the session report's DataHorario date when
' Utils.EData accepts its string form, otherwise the current time. BadDataOn returns one message
' if the picked date is not between Inicio1PGlobal and Fim3PGlobal. Print copies the full picker
' value, time included, into DataDoHorario. OpcionalMethod retitles GroupBox2 with its first
' parameter, if one is passed.
Partial Public Class PreImpressao_DataHorario
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim badData As New List(Of String)
        Dim data = dtpData.Value.Date
        Dim ses = SessionHelper.GetFromSession
        If Not (data.IsBetween(ses.AnoLectivo.Inicio1PGlobal, ses.AnoLectivo.Fim3PGlobal)) _
            Then
            badData.Add("A data não pode estar fora do alcance do ano letivo ativo.")
        End If
        Return badData
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.DataDoHorario = dtpData.Value
    End Sub

    Private Sub PreImpressao_Data_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ses = SessionHelper.GetFromSession
        If (Not Utils.EData(CStr(ses.Report.DataHorario))) Then
            dtpData.Value = Now
        Else
            dtpData.Value = ses.Report.DataHorario.Date
        End If

    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
        If param IsNot Nothing AndAlso param.Length > 0 Then
            Me.GroupBox2.Text = CStr(param(0))
        End If
    End Sub
End Class
