' Shows the active behaviour grades set up for the report's classes as a checkable grid and passes
' the checked ones to the print options. On load, grades are read class by class from the extra
' class data service, deduplicated, sorted by grade and then description, and added as rows that
' carry the Grau object in their Tag. Every row starts checked. The select-all checkbox toggles
' all rows, and Print reads each row's check state and Tag back.
Imports Gizmox.WebGUI.Forms
Imports InovarDal
Imports InovarDal.DataStructRegular
Imports InovarServices
Imports System.Linq
Imports InovarServices.EnsinoBasico.Impressao.EB113
Imports InovarMais.Core.Web.Style

Public Class PreImpressao_GrausDeComportamento
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim errorList As New List(Of String)
        Return errorList
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        Dim lista As New List(Of Grau)
        For Each row As DataGridViewRow In dg.Rows
            ' Rows whose Tag is not a Grau are skipped, so only rows filled by SetDataSource
            ' count.
            If row.Cells(colSelect.Index).Value Then
                Dim grauSelecionado As Grau = TryCast(row.Tag, Grau)

                If grauSelecionado Is Nothing Then
                    Continue For
                End If

                lista.Add(grauSelecionado)
            End If
        Next

        opcoes.GrausDeComportamento = lista
    End Sub

    Private Function GetDTStructure() As DataTable
        Dim dt As New DataTable
        UiExtensions.SetStructure(dt)

        Return dt
    End Function

    Private Sub SetDataSource()
        Dim graus = New List(Of Grau)

        Dim serv = New DadosExtraTurmaService()

        For Each turma In SessionHelper.GetFromSession.Report.Turmas
            Dim dadosTurma = DirectCast(serv, IDadosExtraTurmaService).Get(Of ConfigTurmaComportamento)(turma.Key)

            For Each grauTurma In dadosTurma.Graus.Where(Function(x) x.Ativo)
                ' Two grades are the same when their grade values match and their descriptions
                ' match ignoring case; the first class seen keeps its entry and its class key.
                If graus.Any(Function(g) g.Grau = grauTurma.Grau AndAlso g.Descricao.ToLower() = grauTurma.Descricao.ToLower()) Then
                    Continue For
                End If

                graus.Add(New Grau(grauTurma.Grau, grauTurma.Descricao, turma.Key))
            Next
        Next

        For Each gr In graus.OrderBy(Function(x) x.Grau).ThenBy(Function(x) x.Descricao)
            Dim rowIndex As Integer = dg.Rows.Add(True, gr.Descricao)
            dg.Rows(rowIndex).Tag = gr
        Next

        ' If the checkbox was unchecked, this raises chkTodos_CheckedChanged, which checks every
        ' row.
        Me.chkTodos.Checked = True
    End Sub

    Private Sub PreImpressao_Cargos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GetDTStructure()
        SetDataSource()

        Styler.ForceApply(dg)
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.CheckedChanged
        UiExtensions.CheckUncheckAll(dg, colSelect, chkTodos.Checked, True)
    End Sub
End Class
