' Lets the user tick absence types for a printout. OpcionalMethod rebuilds the checklist from the
' values the caller passes, and Print copies the ticked values into the print options. BadDataOn
' never reports a problem.
Imports System.Collections.Generic
Imports InovarMais.Core.Extensions

Public Class PreImpressao_TiposFaltas
    Implements ImPrePrintable

    #Region "ENUM"

    ''' <summary>
    ''' Print hands these numeric values on, and OpcionalMethod expects its items to convert to
    ''' them.
    ''' </summary>
    Enum Faltas
        <System.ComponentModel.Description("Injustificada")> I = 1
        <System.ComponentModel.Description("Material")> M = 2
        <System.ComponentModel.Description("Disciplinar")> D = 3
        <System.ComponentModel.Description("Justificada")> J = 4
        <System.ComponentModel.Description("Pontualidade")> P = 5
        <System.ComponentModel.Description("Trabalho Para Casa")> TPC = 6
    End Enum

    #End Region

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.TiposFaltas = chklsbFaltas.GetCheckedItemsValue(Of Faltas)("Key")
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
        ' Clearing first means a Nothing param leaves an empty list rather than earlier entries.
        chklsbFaltas.Items.Clear()

        If param IsNot Nothing Then
            Dim tb As New DataTable
            tb.SetStructure()
            For Each item In param
                ' CType throws if an item cannot convert to Faltas, and that stops the fill
                ' part-way.
                Dim f = CType(item, Faltas)
                ' Each row pairs the value with the text GetDescription returns for it, e.g. 6
                ' with its description.
                tb.Rows.Add(f, f.GetDescription)
            Next
            tb.AcceptChanges()

            ' The Key column holds the enum value that Print reads back, and Value is the shown
            ' text.
            chklsbFaltas.SetDataSource(tb, "Key", "Value")
        End If
    End Sub
End Class
