' Lets the user tick courses from a grid filled for the session's school year, pick CSV, Word or
' PDF output and add notes, then passes those choices to a callback the caller sets. Populate must
' run before saving, because each row's Tag holds the course id that saving collects.
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques
Imports InovarMais.Core.Shared

Public Class JOpcoesS24

#Region "Events"

    Public Opcoes As Action(Of List(Of Integer), String, DownloadContentType)

#End Region

#Region "Methods"

    Public Sub Populate()
        DG.Clear()
        For Each item As KeyValuePair(Of Integer, String) In InovarServices.EnsinoSecundario.Impressao.S24.GetListaCursos(SessionHelper.GetFromSession.AnoLectivo.Inteiro)
            DG.Rows.Add(False, item.Value)
            ' The Tag keeps the course key that btnSave_Click reads back into the id list.
            DG.LastRow.Tag = item.Key
        Next
    End Sub
#End Region

#Region "Events handlers"

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' If no radio button is checked, fileSave stays at the enum's zero value.
        Dim fileSave As DownloadContentType
        If Me.rbtExcel.Checked Then
            fileSave = DownloadContentType.Csv
        ElseIf Me.rbtDoc.Checked Then
            fileSave = DownloadContentType.Word
        ElseIf Me.rbtPDF.Checked Then
            fileSave = DownloadContentType.Pdf
        End If

        Dim idCursos As New List(Of Integer)

        For Each l As DataGridViewRow In DG.Rows
            If CBool(l.Cells(ckbImp.Name).Value) Then idCursos.Add(CInt(l.Tag))
        Next

        ' At least one ticked course is required; otherwise the form warns and stays open.
        If idCursos.Count = 0 Then
            MyMsg.W("Tem que selecionar um curso.")
            Exit Sub
        End If

        Me.Close()
        Me.Dispose()

        ' The callback is optional; when it is unset, closing the form is the only effect.
        If Opcoes IsNot Nothing Then Opcoes(idCursos, txtObservacoes.Text, fileSave)

    End Sub

#End Region

End Class
