Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Namespace InovarMais.Core.Extensions

    Public Module ComboBoxColumns

        ''' <summary>Widens the drop-down lists of the screens' grid combo column to its widest item text (its items, or the rows of its data source), plus extra pixels.</summary>
        <Extension>
        Public Sub TrySetAutoDropDownWidthAccurate(ByVal col As Gizmox.WebGUI.Forms.DataGridViewComboBoxColumn, Optional ByVal extra As Integer = 0)
            ' A Nothing column, or a template that is not a combo cell, ends the method with no
            ' width changed.
            Dim modelo = TryCast(col?.CellTemplate, DataGridViewComboBoxCell)
            If modelo Is Nothing Then Return
            Dim textos As New List(Of String)
            For Each item In modelo.Items
                textos.Add(Convert.ToString(item))
            Next
            ' A DataTable source is walked through its DefaultView, so that view's filter and sort
            ' decide which rows are measured; any other enumerable source is walked as it is.
            Dim linhas As IEnumerable = Nothing
            If TypeOf modelo.DataSource Is DataTable Then
                linhas = DirectCast(modelo.DataSource, DataTable).DefaultView
            ElseIf TypeOf modelo.DataSource Is IEnumerable Then
                linhas = DirectCast(modelo.DataSource, IEnumerable)
            End If
            If linhas IsNot Nothing Then
                For Each item In linhas
                    Dim drv = TryCast(item, DataRowView)
                    ' A table row gives the text of its DisplayMember column; anything else, or a
                    ' row whose table lacks that column, is measured by its ToString text.
                    If drv IsNot Nothing AndAlso Not String.IsNullOrEmpty(modelo.DisplayMember) AndAlso drv.Row.Table.Columns.Contains(modelo.DisplayMember) Then
                        textos.Add(Convert.ToString(drv(modelo.DisplayMember)))
                    Else
                        textos.Add(Convert.ToString(item))
                    End If
                Next
            End If
            ' With no texts to measure, the column and its cells keep their current widths.
            If textos.Count = 0 Then Return
            Dim font = If(col.DataGridView IsNot Nothing, col.DataGridView.Font, Control.DefaultFont)
            ' Starting from the column's own width keeps the list from ever being narrower than
            ' the column; for example, with a column of 120, a widest text of 90, a scroll bar of
            ' 17 and extra 5, the result 112 loses and the width stays 120.
            Dim widest As Integer = col.Width
            For Each t In textos
                Dim w = TextRenderer.MeasureText(If(t, ""), font).Width + SystemInformation.VerticalScrollBarWidth + extra
                If w > widest Then widest = w
            Next
            ' The template's width covers cells made from it; the loop below also sets each cell
            ' already in the grid at this column's index.
            modelo.DropDownWidth = widest
            If col.DataGridView IsNot Nothing Then
                For Each row As DataGridViewRow In col.DataGridView.Rows
                    Dim c = TryCast(row.Cells(col.Index), DataGridViewComboBoxCell)
                    If c IsNot Nothing Then c.DropDownWidth = widest
                Next
            End If
        End Sub

    End Module

End Namespace
