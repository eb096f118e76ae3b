Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Namespace InovarMais.Core.Web.Extensions.UI

    Public Module ListViews

        ''' <summary>Moves the item at sourceIndex of the list to targetIndex (the other items shift).</summary>
        <Extension>
        Public Sub MoveItem(ByVal lv As ListView, ByVal sourceIndex As Integer, ByVal targetIndex As Integer)
            ' A source index outside the list, a missing list, or a move onto itself returns
            ' without changes; a target index outside the list is not rejected but clamped below.
            If lv Is Nothing OrElse sourceIndex < 0 OrElse sourceIndex >= lv.Items.Count OrElse sourceIndex = targetIndex Then Return
            ' Pairs with EndUpdate in the Finally, so redrawing resumes even if the removal or
            ' insert throws.
            lv.BeginUpdate()
            Try
                Dim item = lv.Items(sourceIndex)
                lv.Items.RemoveAt(sourceIndex)
                ' After the removal the list is one shorter, so the target is clamped to 0..Count:
                ' with 5 items, moving item 1 to 9 inserts it at 4, the end.
                lv.Items.Insert(Math.Max(0, Math.Min(targetIndex, lv.Items.Count)), item)
            Finally
                lv.EndUpdate()
            End Try
        End Sub

    End Module

End Namespace
