' Shows, in a checked list, the disciplines of the report's teacher for the session's school year,
' with one entry per discipline. It pre-ticks the session's discipline and passes the ticked
' entries to the print options. Load binds the list only while it is empty, but it resets the
' ticks on every load. chkTodos ticks or unticks every entry through SetChecks.
Imports InovarServices
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Collections

Public Class PreImpressao_DisciplinasDocenteAEC
    Implements ImPrePrintable
    Dim sAEC As Municipios.MunicipioAECService
    Dim sImp213 As New Impressao.EB216

    Private Sub PreImpressao_DisciplinasDocenteAEC_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim sessao = SessionHelper.GetFromSession

        ' The guard stops a later load from fetching and binding again. The SetChecks call below
        ' still runs each time, so any ticks the user made are replaced by the session's
        ' discipline.
        If ListaDisciplinas.Items.Count = 0 Then
            Me.ListaDisciplinas.DataSource = GetDisciplinas(sessao.AnoLectivo.Inteiro)
            Me.ListaDisciplinas.ValueMember = "Pk_Disciplina"
            Me.ListaDisciplinas.DisplayMember = "NomeExtenso"
        End If

        InovarMais.Core.Web.Style.Styler.ForceApply(Me.ListaDisciplinas)
        Me.SetChecks({sessao.Report.FK_Disciplina})
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Function GetDisciplinas(anoLectivo As Integer) As List(Of Impressao.EB216.Disciplinas)
        Dim sessao As SessionHelper = SessionHelper.GetFromSession

        Dim hashNomesProf As New Dictionary(Of Integer, String)

        Dim pkProf As Integer = sessao.Report.FK_Professor

        hashNomesProf = UtilService.HashNomesProfessores({pkProf}.ToList)

        Dim profAEC As New Municipios.MunicipioAECService.Professor With {.IdProfessor = sessao.Report.FK_Professor, .Professor = hashNomesProf.Try(pkProf, "Professor não encontrado")}

        Dim lstDisciplinas As New List(Of Impressao.EB216.Disciplinas)


        lstDisciplinas = Me.sImp213.GetDisciplinasDoProfessorAEC(profAEC.IdProfessor, anoLectivo)

        If Not lstDisciplinas.Any Then
            Return lstDisciplinas
        Else
            ' Keeps the first entry per Pk_Disciplina: entries with keys 5, 8, 5 give two items, 5
            ' and 8, with the first 5 kept.
            Return lstDisciplinas.GroupBy(Function(x) x.Pk_Disciplina).Select(Function(x) x.First).ToList
        End If
    End Function

    Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.CheckedChanged
        SetChecks()
    End Sub

    ''' <summary>
    ''' With no keys, every item follows chkTodos. Otherwise an item is ticked only if its
    ''' Pk_Disciplina is in the keys; for example, {5} ticks just discipline 5. Items of any other
    ''' type are unticked.
    ''' </summary>
    Private Sub SetChecks(Optional ByVal pksASeleccionar As IEnumerable(Of Integer) = Nothing)
        If pksASeleccionar Is Nothing Then
            For i As Integer = 0 To ListaDisciplinas.Items.Count - 1
                ListaDisciplinas.SetItemChecked(i, chkTodos.Checked)
            Next
        Else
            For i As Integer = 0 To ListaDisciplinas.Items.Count - 1
                Dim disc = TryCast(ListaDisciplinas.Items(i), Impressao.EB216.Disciplinas)
                If disc IsNot Nothing Then
                    ListaDisciplinas.SetItemChecked(i, pksASeleccionar.Contains(disc.Pk_Disciplina))
                Else
                    ListaDisciplinas.SetItemChecked(i, False)
                End If
            Next
        End If
    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        ' Always empty, so printing with no discipline ticked is never blocked here.
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        Dim l As New List(Of Impressao.EB216.Disciplinas)

        ' Only ticked items of type Disciplinas are passed on, and a new list replaces
        ' DisciplinasDocenteAEC on each call.
        For Each item As Object In Me.ListaDisciplinas.CheckedItems
            Dim d = TryCast(item, Impressao.EB216.Disciplinas)
            If d IsNot Nothing Then
                l.Add(d)
            End If
        Next

        opcoes.DisciplinasDocenteAEC = l
    End Sub
End Class
