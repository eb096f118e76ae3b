''' <summary>
''' Lets the user pick a font size for the print options. On load it fills a table with sizes 8
''' through 16, using each number for both columns of its row, binds cmb to it and preselects 8.
''' BadDataOn returns a single message when nothing is selected and an empty list otherwise. Print
''' copies the selected value, converted to Integer, into FonteTamanho; with no selection CInt turns
''' Nothing into 0.
''' </summary>
Public Class PreImpressao_FonteTamanho
    Implements ImPrePrintable

    Enum TipoCarregamento
        Todos
        Turma
    End Enum

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lstMessages As New List(Of String)
        If cmb.SelectedItem Is Nothing Then
            lstMessages.Add("Tem que selecionar um item.")
            Return lstMessages
        End If
        Return lstMessages
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.FonteTamanho = CInt(cmb.SelectedValue)
    End Sub

    Private Sub PreImpressao_Docentes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dt As DataTable = GetDTStructure()
        For index = 8 To 16
            dt.Rows.Add(index, index)
        Next

        cmb.SetDataSource(dt, "Key", "Value")
        cmb.SelectedValue = 8
        cmb.TrySetAutoDropDownWidth()
    End Sub

    Private Function GetDTStructure() As DataTable
        Dim dt As New DataTable
        dt.SetStructure()
        Return dt
    End Function

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
        If Not param Is Nothing AndAlso param.Length = 1 Then
            Dim tipo As Type
            tipo = param(0).GetType

            Dim tipoint As Type = GetType(Integer)
        End If
    End Sub
End Class
