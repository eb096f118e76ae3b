' Shows each discipline and its class in a grid with an unticked box, filled by PopulateForm from
' a table with Disciplinas and Turma columns. On save it copies the ticked rows into a new table,
' closes the form and raises ActualizaDisciplinas with that table and the include-reason checkbox
' state.
Imports InovarMais.Core.Web, Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Forms

Public Partial Class JEscolheDisciplinasParaAnulacao
    Inherits FormBase
    Public Sub New()
        ' Essa chamada é exigida pelo Windows Form Designer.
        InitializeComponent()

        ' Adicione qualquer código de inicialização após a chamada InitializeComponent().
    End Sub

    Public Sub PopulateForm(ByVal dt As DataTable)

        DGDisciplina.Clear()

        For Each row As DataRow In dt.Rows
            ' Values go in grid column order, so the middle False leaves every row unticked.
            DGDisciplina.Rows.Add(row.Item("Disciplinas"), False, row.Item("Turma"))
        Next

        DGDisciplina.Update()

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim dtAux As DataTable = New DataTable
        dtAux.Columns.Add("Disciplinas")
        dtAux.Columns.Add("Turma")
        dtAux.AcceptChanges()

        For Each row As DataGridViewRow In DGDisciplina.Rows
            If row.Cells(dgtAnulou.Name).Value = True Then
                ' Turma is filled from the dgtAno cell.
                dtAux.Rows.Add(row.Cells(dgtDisciplinas.Name).Value, row.Cells(dgtAno.Name).Value)
            End If
        Next

        Me.Close()
        Me.Dispose()

        ' Raised after Close and Dispose, so handlers receive only the local table and checkbox
        ' value.
        RaiseEvent ActualizaDisciplinas(dtAux, ckbIncluirMotivo.Checked)
    End Sub

    Public Event ActualizaDisciplinas As Action(Of DataTable, Boolean)

    ''' <summary>
    ''' Closing any other way disposes the form without raising ActualizaDisciplinas.
    ''' </summary>
    Private Sub JEscolheDisciplinasParaAnulacao_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Dispose()
    End Sub
End Class
