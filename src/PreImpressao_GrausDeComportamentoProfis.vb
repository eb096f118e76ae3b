''' <summary>
''' Lets the user pick which behaviour grades go into a report. On load it collects the active
''' grades set for each class in the session's report, merges duplicates, and adds them as checked
''' grid rows, each tagged with its grade object. Print then copies the tags of the checked rows
''' into the options, so Load must fill the grid before Print runs.
''' </summary>
Public Class PreImpressao_GrausDeComportamentoProfis
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim bd As New List(Of String)

        Return bd
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        Dim l = New List(Of InovarServices.EnsinoBasico.Impressao.EB113.Grau)

        For Each r As Gizmox.WebGUI.Forms.DataGridViewRow In Me.dg.Rows
            ' The select cell's value is used directly as a Boolean, and rows without a grade tag
            ' are skipped.
            If r.Cells(Me.colSelect.Index).Value Then
                Dim gc = TryCast(r.Tag, InovarServices.EnsinoBasico.Impressao.EB113.Grau)
                If Not IsNothing(gc) Then
                    l.Add(gc)
                End If
            End If
        Next

        opcoes.GrausDeComportamento = l
    End Sub

    Private Function GetDTStructure() As DataTable
        Dim ta As New DataTable
        ta.SetStructure()

        Return ta
    End Function

    Private Sub SetDataSource()
        Dim l As New List(Of InovarServices.EnsinoBasico.Impressao.EB113.Grau)
        For Each t In SessionHelper.GetFromSession.Report.Turmas
            Dim c = New InovarServices.GLOBAL_.ComportamentoAlunoService().GetConfigDadosExtraTurmaComportamento(InovarMais.Core.Shared.AppItem.EnsinoBasico, t.Key)

            For Each gc As InovarDal.DataStructRegular.ConfigTurmaComportamento.GrauComportamento In c.Graus.Where(Function(x) x.Ativo)
                ' A grade counts as a duplicate when its number matches and its description
                ' matches ignoring case, so the first class seen supplies the stored key.
                If Not l.Any(Function(x) x.Grau = gc.Grau AndAlso x.Descricao.ToLower = gc.Descricao.ToLower) Then
                    l.Add(New InovarServices.EnsinoBasico.Impressao.EB113.Grau(gc.Grau, gc.Descricao, t.Key))
                End If
            Next
        Next

        For Each gc In l.OrderBy(Function(x) x.Grau).ThenBy(Function(x) x.Descricao)
            Dim rid = Me.dg.Rows.Add(True, gc.Descricao)
            Me.dg.Rows(rid).Tag = gc
        Next

        ' Setting this raises CheckedChanged, which checks every row.
        chkTodos.Checked = True
    End Sub

    Private Sub PreImpressao_Cargos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GetDTStructure()
        SetDataSource()
        InovarMais.Core.Web.Style.Styler.ForceApply(dg)
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.CheckedChanged
        dg.CheckUncheckAll(colSelect, chkTodos.Checked, True)
    End Sub
End Class
