''' <summary>
''' Asks the user to pick a school from the current application's school group and writes the chosen
''' key into PrePrintDTO. On load, Fill copies the EscolaService list into a Key/Value DataTable and
''' binds it to the combo. BadDataOn returns one message while nothing is selected.
''' </summary>
Public Class PreImpressao_Escola
    Implements ImPrePrintable

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lista As New List(Of String)

        If cmbEscola.SelectedItem Is Nothing Then lista.Add("Tem que selecionar uma escola.")

        Return lista
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.PK_EscolaAgrupamento = cmbEscola.GetSelectedItem()
    End Sub

    Private Sub PreImpressao_Docentes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Fill()
    End Sub


    Private Sub Fill()
        Dim listEscolas As New DataTable
        listEscolas.Columns.Add("Key", GetType(Int32))
        listEscolas.Columns.Add("Value", GetType(String))
        listEscolas.AcceptChanges()

        For Each agr In (New InovarServices.GLOBAL_.EscolaService).DaListaEscolaAgrupamento(ApplicationHelper.GetFromApplication().Escola.ID, True)
            ' Key holds the school-group primary key and Value the school name.
            listEscolas.Rows.Add(agr.Pk_EscolaAgrupamento, agr.NomeEscola)
        Next
        listEscolas.AcceptChanges()

        ' The combo shows Value and returns Key, ordered by the Value column.
        cmbEscola.SetDataSource(listEscolas.Sort("Value", True), "Key", "Value")
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
