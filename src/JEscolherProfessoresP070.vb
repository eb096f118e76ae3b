' Shows a dialog where the user picks the teacher type (course or class), the subjects and the
' print options, then passes them to a callback. On load it links the two teacher-type checkboxes
' and fills the grid with the subjects of the course of the selected minutes. Each grid row starts
' checked and keeps its subject ID in its Tag. OK checks that a teacher type is chosen, collects
' the IDs of the checked rows and closes the form. It then calls PodeImprimir, so the caller must
' set that callback first.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web

Public Class JEscolherProfessoresP070

    Inherits FormBase

    ' 2024.03.01 - Ata de Conselho Turma NEE. Foram alterados os parâmetros que estão a ser passados ao construtor
    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, List(Of Integer), Boolean)
    Private Sub btOk_Click(sender As Object, e As EventArgs) Handles btOk.Click
        ' Unchecking either box also clears the other, so both can end up unchecked; this check
        ' catches that case.
        If Not (CkProfessoresCurso.Checked) And Not (CkProfessoresTurma.Checked) Then
            MyMsg.W("Não indicou o Tipo de Professores", "Imprimir")
            Exit Sub
        End If

        Dim lstDisciplinas As List(Of Integer) = New List(Of Integer)
        ' Each row Tag holds the subject ID that the Load handler stored there.
        For Each Dr As DataGridViewRow In DG.Rows
            If CBool(Dr.Cells(ckbDisciplina.Index).Value) Then
                lstDisciplinas.Add(CInt(Dr.Tag))
            End If
        Next

        ' The selections are read into locals before the form is disposed and closed, and the
        ' callback gets only those copies.
        Me.Dispose()
        Me.Close()

        If PodeImprimir IsNot Nothing Then
            ' Only the course flag is passed, so False means class teachers.
            PodeImprimir(CkProfessoresCurso.Checked, chkAssinaturaSeparada.Checked, chkWord.Checked,
                         chkNaoImprimeData.Checked, chkOrdemTrabalhos.Checked, chkMostraTurma.Checked,
                         ckbIncluirAnexos.Checked, lstDisciplinas, chkNomeReduzido.Checked)
        End If
    End Sub

    Private Sub CkProfessoresCurso_CheckedChanged(sender As Object, e As EventArgs)
        ' The handler is detached so clearing the other box does not run its own handler and clear
        ' this box in turn.
        RemoveHandler CkProfessoresTurma.CheckedChanged, AddressOf CkProfessoresTurma_CheckedChanged
        CkProfessoresTurma.Checked = False
        AddHandler CkProfessoresTurma.CheckedChanged, AddressOf CkProfessoresTurma_CheckedChanged
    End Sub

    Private Sub CkProfessoresTurma_CheckedChanged(sender As Object, e As EventArgs)
        RemoveHandler CkProfessoresCurso.CheckedChanged, AddressOf CkProfessoresCurso_CheckedChanged
        CkProfessoresCurso.Checked = False
        AddHandler CkProfessoresCurso.CheckedChanged, AddressOf CkProfessoresCurso_CheckedChanged
    End Sub

    Private Sub JEscolherProfessoresP070_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The handlers are attached here instead of with Handles so they can be detached and
        ' attached again at runtime.
        AddHandler CkProfessoresCurso.CheckedChanged, AddressOf CkProfessoresCurso_CheckedChanged
        AddHandler CkProfessoresTurma.CheckedChanged, AddressOf CkProfessoresTurma_CheckedChanged

        Dim SH As SessionHelper = SessionHelper.GetFromSession()
        Dim ActaId As Integer = SH.ReportProfissional.Reporting_Actas_IDActaSeleccionadaDC
        Dim AnoLectivo As Integer = SH.AnoLectivoProfissional.AnoLectivoInteiro
        Dim EscolaID As Integer = ApplicationHelper.GetFromApplication().Escola.ID
        Dim actasDireccaoCurso = New InovarProfissionalDAL.DAL.ActasDireccaoCurso(ActaId)

        chkWord.Enabled = SessionHelper.GetFromSession().ReportProfissional.Reporting_Actas_ActaDireccaoTurmaCanUseWord

        ' Preencher Disciplinas
        Dim servicoCurso As InovarProfissionalDAL.DAL.CursoService = New InovarProfissionalDAL.DAL.CursoService
        Dim lstTurmas As List(Of Integer) = servicoCurso.DaLista3TurmasDoCurso(AnoLectivo, EscolaID, actasDireccaoCurso.Fk_Curso)
        ' lstTurmas must have at least three entries, or indexing fails.
        Dim disciplinasCurso As List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasCurso) = servicoCurso.PreencheDisciplinasCursoDisponivel(lstTurmas(0), lstTurmas(1), lstTurmas(2))
        ' Keyed by subject ID, so a subject shared by several classes gives one row, and the last
        ' name read wins.
        Dim dictDisciplinas As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
        For Each ds As InovarProfissionalDAL.DALDTOs.DTODisciplinasCurso In disciplinasCurso
            dictDisciplinas(ds.Fk_Disciplina) = ds.NomeExtenso
        Next

        For Each kv As KeyValuePair(Of Integer, String) In dictDisciplinas
            DG.Rows.Add(New Object() {kv.Value, True})
            DG.LastRow().Tag = kv.Key
        Next
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' The grid is hidden while every row is set to match CheckBox1.
        DG.Visible = False
        For Each Dr As DataGridViewRow In DG.Rows
            Dr.Cells(ckbDisciplina.Index).Value = CheckBox1.Checked
        Next
        DG.Visible = True
    End Sub
End Class
