' Lets the user pick which students of a class go into a printed report, and which subjects each
' student gets in it. PopulateForm stores the class and the preselected student, then
' PreencheAlunos fills the grid and the per-student subject dictionary from the filter checkboxes.
' Changing a checkbox reloads both, and double-clicking a row opens an editor whose result
' replaces that student's list. Printing copies the ticked students' lists into the session,
' closes the form and then invokes AlunosEscolhidos.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico

Public Class JConfigTermos
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Stays 0 until PopulateForm runs, and the checkbox handlers test it against Nothing (0 for
    ''' Integer) so they skip reloading before then.
    ''' </summary>
    Private pkTurma As Integer
    Private pkAlunoSelecionado As Integer
    ''' <summary>
    ''' Raised while ckbSemNotas_CheckedChanged clears the other boxes, so each cleared box skips
    ''' its own reload and a single reload runs at the end.
    ''' </summary>
    Dim FlagDoSemNotas As Boolean
    Dim sMatriculaNL As New MatriculasNovoLayoutService
    Dim sMatriculaSecundario As New EnsinoSecundario.MatriculasService

    Public AlunosEscolhidos As Action(Of Boolean, Boolean)
    ''' <summary>
    ''' Lookups use the DTO instance kept in each row's Tag, so a row and its entry must come from
    ''' the same load.
    ''' </summary>
    Public dicComDisciplinas As New Dictionary(Of DTOAlunosTurma, List(Of DTODisciplinaImpressaoS6))

    ''' <summary>
    ''' Must run before the form is used, because every reload reads pkTurma.
    ''' </summary>
    Public Sub PopulateForm(idTurma As Integer, idAlunoSelecionado As Integer)

        pkTurma = idTurma

        pkAlunoSelecionado = idAlunoSelecionado

        PreencheAlunos()

    End Sub

    Private Sub PreencheAlunos()

        Dim aluNoNi = sMatriculaNL.DaListaAlunosTurmaComEncEducacao(pkTurma)
        aluNoNi = sMatriculaSecundario.AcertaNumeracaoDaTurma(aluNoNi, pkTurma)
        ' Each ticked filter adds one code for the service. For example, Frequencia and Reap2F
        ' ticked give {"F", "2R"}.
        Dim listootras As New List(Of String)
        If ckbFrequencia.Checked Then listootras.Add("F")
        If ckbExame1.Checked Then listootras.Add("1F")
        If ckbExame2.Checked Then listootras.Add("2F")
        If ckbExame3.Checked Then listootras.Add("3F")
        If ckbReap1F.Checked Then listootras.Add("1R")
        If ckbReap2F.Checked Then listootras.Add("2R")
        If ckbReap3F.Checked Then listootras.Add("3R")
        If ckbSemNotas.Checked Then listootras.Add("S")

        ' A reload rebuilds every row and replaces each student's subject list, so manual ticks
        ' and subject edits are lost whenever a filter changes.
        DGAlunos.Clear()
        For Each aluno As DTOAlunosTurma In aluNoNi
            Dim deve_estar_selecionado As Boolean = False
            ' Only the student passed to PopulateForm starts ticked.
            If aluno.FK_Aluno = pkAlunoSelecionado Then
                deve_estar_selecionado = True
            End If

            dicComDisciplinas(aluno) = sMatriculaSecundario.DaListaDisciplinasAlunoTermos(aluno.FK_Matricula, listootras, SessionHelper.GetFromSession.AnoLectivo.Inteiro, ckbExternos.Checked, ckbSemNotas.Checked, ckbIngresso.Checked, ckbRemoverCIFNegativas.Checked)
            DGAlunos.Rows.Add(aluno.NumeroProcesso, aluno.NomeAluno, deve_estar_selecionado)
            DGAlunos.LastRow.Tag = aluno
        Next
        ' The sort moves each Tag with its row, so later lookups still match.
        DGAlunos.Sort(dgtNome, System.ComponentModel.ListSortDirection.Ascending)

    End Sub

    Private Sub JConfigTermos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dispose()
    End Sub

    Private Sub btGravar_Click(sender As Object, e As EventArgs) Handles btImprimir.Click

        Dim dicComDisciplinasLocal As New Dictionary(Of DTOAlunosTurma, List(Of DTODisciplinaImpressaoS6))

        ' With SemNotas ticked, the check that at least one option is chosen is skipped.
        If ckbSemNotas.Checked Then
            TheRealShit()
            Exit Sub
        End If

        ' Only these eight boxes count as an option, so ckbIngresso or ckbRemoverCIFNegativas
        ' alone is refused.
        If ckbFrequencia.Checked = False And ckbExame1.Checked = False And ckbExame2.Checked = False And ckbReap1F.Checked = False And ckbReap2F.Checked = False And ckbExame3.Checked = False And ckbReap3F.Checked = False And ckbExternos.Checked = False Then
            MyMsg.W("Tem que selecionar uma das opções.")
            Exit Sub
        End If

        For Each row As DataGridViewRow In DGAlunos.Rows

            If row.Cells(dgtImprimir.Name).Value Then
                Dim aluno As DTOAlunosTurma = row.Tag
                dicComDisciplinasLocal(aluno) = dicComDisciplinas(aluno)
            End If

        Next

        If dicComDisciplinasLocal.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        ' The report reads the selection from the session, so it is stored before the callback
        ' runs.
        Dim Sessao = SessionHelper.GetFromSession
        Sessao.Report.Reporting_Lista_Alunos_S6 = dicComDisciplinasLocal
        Sessao.SetToSession()

        Me.Close()
        Me.Dispose()

        ' Runs after the form is closed, passing the state of the show-date box and of rbtnSim.
        If AlunosEscolhidos IsNot Nothing Then
            AlunosEscolhidos.Invoke(ckMostraData.Checked, rbtnSim.Checked)
        End If

    End Sub

    ''' <summary>
    ''' Collects the ticked rows like the print handler, but without requiring an exam option.
    ''' </summary>
    Private Sub TheRealShit()

        Dim dicComDisciplinasLocal As New Dictionary(Of DTOAlunosTurma, List(Of DTODisciplinaImpressaoS6))

        For Each row As DataGridViewRow In DGAlunos.Rows

            If row.Cells(dgtImprimir.Name).Value Then
                Dim aluno As DTOAlunosTurma = row.Tag
                dicComDisciplinasLocal(aluno) = dicComDisciplinas(aluno)
            End If

        Next

        For Each keyVal In dicComDisciplinasLocal

            For Each disc In keyVal.Value

            Next

        Next

        If dicComDisciplinasLocal.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        Dim Sessao = SessionHelper.GetFromSession
        Sessao.Report.Reporting_Lista_Alunos_S6 = dicComDisciplinasLocal
        Sessao.SetToSession()

        Me.Close()
        Me.Dispose()

        If AlunosEscolhidos IsNot Nothing Then
            AlunosEscolhidos.Invoke(ckMostraData.Checked, rbtnSim.Checked)
        End If

    End Sub

    ''' <summary>
    ''' Sets the print tick on every row to match the master box.
    ''' </summary>
    Private Sub ckbImprimir_CheckedChanged(sender As Object, e As EventArgs) Handles ckbImprimir.CheckedChanged

        For Each r As DataGridViewRow In DGAlunos.Rows
            r.Cells(dgtImprimir.Name).Value = ckbImprimir.Checked
        Next

        DGAlunos.Update()

    End Sub

    Private Sub DGAlunos_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGAlunos.CellDoubleClick
        If DGAlunos.SkipCellClick(e) Then Exit Sub

        ' RecebeLista reads CurrentRow again, so it relies on the current row staying the same
        ' while the modal editor is open.
        Dim ATurma As DTOAlunosTurma = DGAlunos.CurrentRow.Tag

        Dim editor As New JEscolheDisciplinaS6
        editor.PopulateForm(dicComDisciplinas(ATurma))
        AddHandler editor.PassaLista, AddressOf RecebeLista
        editor.ShowDialog()
    End Sub

    ''' <summary>
    ''' Replaces the whole subject list of the current row's student with the list returned by the
    ''' editor.
    ''' </summary>
    Private Sub RecebeLista(lista As List(Of DTODisciplinaImpressaoS6))

        Dim ATurma As DTOAlunosTurma = DGAlunos.CurrentRow.Tag
        dicComDisciplinas(ATurma) = lista

    End Sub

    Private Sub ckbExame1_CheckedChanged(sender As Object, e As EventArgs) Handles ckbFrequencia.CheckedChanged, ckbExame1.CheckedChanged, ckbExame2.CheckedChanged, ckbReap1F.CheckedChanged, ckbReap2F.CheckedChanged, ckbExternos.CheckedChanged, ckbRemoverCIFNegativas.CheckedChanged, ckbReap3F.CheckedChanged, ckbExame3.CheckedChanged

        If FlagDoSemNotas Then Exit Sub
        ' Skips reloading before PopulateForm has set the class.
        If pkTurma = Nothing Then Exit Sub

        PreencheAlunos()

    End Sub

    Private Sub ckbSemNotas_CheckedChanged(sender As Object, e As EventArgs) Handles ckbSemNotas.CheckedChanged

        If pkTurma = Nothing Then Exit Sub

        ' Clearing ckbImprimir also unticks all rows through its handler. Unticking SemNotas
        ' clears nothing, but the grid still reloads.
        If ckbSemNotas.Checked Then
            FlagDoSemNotas = True
            ckbExame1.Checked = False
            ckbExame2.Checked = False
            ckbExame3.Checked = False
            ckbExternos.Checked = False
            ckbFrequencia.Checked = False
            ckbImprimir.Checked = False
            ckbReap1F.Checked = False
            ckbReap2F.Checked = False
            ckbReap3F.Checked = False
            FlagDoSemNotas = False
        End If

        PreencheAlunos()

    End Sub

    ''' <summary>
    ''' Reloads like the other filters. FlagDoSemNotas also suppresses it, although the SemNotas
    ''' handler does not change this box.
    ''' </summary>
    Private Sub ckbIngresso_CheckedChanged(sender As Object, e As EventArgs) Handles ckbIngresso.CheckedChanged
        If FlagDoSemNotas Then Exit Sub
        If pkTurma = Nothing Then Exit Sub

        PreencheAlunos()
    End Sub
End Class
