''' <summary>
''' Pre-print option that PrePrint offers as Opcao.Vacinas: the vaccine to report on, from the
''' school's list; "Todas" leaves PrePrintDTO.IdVacina empty (every vaccine).
''' </summary>
Public Class PreImpressao_Vacinas
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    Friend WithEvents lblVacina As New Gizmox.WebGUI.Forms.Label With {.AutoSize = True, .Location = New Point(5, 7), .Text = "Vacina"}
    Friend WithEvents cbVacina As New Gizmox.WebGUI.Forms.ComboBox With {.Location = New Point(60, 4), .Width = 260, .DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList}

    Public Sub New()
        Me.Controls.Add(lblVacina)
        Me.Controls.Add(cbVacina)
        Me.Size = New Size(328, 30)
        ' Every vaccine is read, sorted by designation, and stored as a pair of key pk_vacina and
        ' displayed Value designacao.
        Dim vacinas = InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.Inovar, "SELECT pk_vacina, designacao FROM vacina ORDER BY designacao")
        ' Key 0 marks "Todas"; it is added first, so SelectedIndex 0 below makes it the default
        ' choice.
        cbVacina.Items.Add(New KeyValuePair(Of Integer, String)(0, "Todas"))
        For Each r As DataRow In vacinas.Rows
            cbVacina.Items.Add(New KeyValuePair(Of Integer, String)(CInt(r("pk_vacina")), CStr(r("designacao"))))
        Next
        cbVacina.DisplayMember = "Value"
        cbVacina.SelectedIndex = 0
    End Sub

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        Dim escolhida = CType(cbVacina.SelectedItem, KeyValuePair(Of Integer, String))
        ' Key 0 becomes an empty IdVacina (every vaccine); any other key passes through, e.g.
        ' pk_vacina 7 gives IdVacina 7.
        opcoes.IdVacina = If(escolhida.Key = 0, CType(Nothing, Integer?), escolhida.Key)
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
End Class
