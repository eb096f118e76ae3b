''' <summary>
''' Lets the user choose a meeting moment from a combo box and passes its id into the print options.
''' OpcionalMethod can preset an id, and Fill selects it when the form loads. Without a preset the
''' id stays 0, which matches the blank first row that BadDataOn rejects.
''' </summary>
Public Class PreImpressao_EscolheMomentoDeReuniao
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lst As New List(Of String)
        If CInt(cbxMomentos.SelectedValue) = 0 Then
            lst.Add("Selecione um momento.")
        End If
        Return lst
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        Dim id As Integer = CInt(cbxMomentos.SelectedValue)
        opcoes.IDMomento = id
    End Sub

    Private Sub PreImpressao_Docentes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Fill()
    End Sub

    Private Sub Fill()
        Dim dt As New DataTable
        dt.SetStructure
        ' This placeholder row has key 0, so no real moment is selected by default.
        dt.Rows.Add("0", "")
        For Each item In (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout).DaListaMomentos()
            dt.Rows.Add(item.Pk_CalendarioMomento, item.Designacao)
        Next
        dt.AcceptChanges()
        cbxMomentos.SetDataSource(dt, "Key", "Value")
        ' This applies the id stored by OpcionalMethod, so that call must happen before Load for
        ' the preset to show.
        cbxMomentos.SelectedValue = IdMonento
    End Sub


    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        ' Null or empty input keeps the current id.
        If param Is Nothing OrElse param.Count = 0 Then Exit Sub
        IdMonento = CInt(param.First)
    End Sub

    Private IdMonento As Integer
End Class
