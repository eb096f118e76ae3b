' A dialog that lists a student's subjects for a class, lets the user untick the ones to leave out
' and choose print options, then passes the filtered subject data and those options to the caller.
' PopulateForm must run first: it fills DSDisciplinas and links each grid row to its source
' DataRow through Tag. The print button uses those tags to remove unticked rows, then invokes
' PodeImprimir. SemMediaDecLei139, set while populating, keeps the course-average option hidden
' whenever chkMedia is toggled.
Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL

Public Class JConfigurarP084
    ''' <summary>
    ''' Callback arguments, in order: FCT, PAP, observations, average, the filtered DataSet, Word
    ''' output, course average, black lettering and enrolment observations.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, Boolean, DataSet, Boolean, Boolean, Boolean, Boolean)
    Dim DSDisciplinas As New DataSet
    Dim SemMediaDecLei139 As Boolean = False

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Dispose()
        Close()
    End Sub

    Sub PopulateForm(IDTurma As Integer, IDAluno As Integer)
        Cursor = Cursors.WaitCursor

        Dim svc As New InovarProfissionalDAL.DAL.HabilitacaoService
        Dim ServMatricula As New InovarProfissionalDAL.DAL.MatriculaServiceNew

        Dim strAgrupMatricula As String = ""
        ' The grouping string narrows the subject query only when the student has multiple
        ' enrolments in the class; otherwise it stays empty.
        Dim checkMultiplaMatric As Tuple(Of Boolean, String) = ServMatricula.CheckMultiplaMatricTurma_GetAgrupMatricula(IDTurma, IDAluno)
        If checkMultiplaMatric.Item1 Then
            strAgrupMatricula = checkMultiplaMatric.Item2
        End If

        DGDisciplina.Clear()
        DSDisciplinas.Tables.Add(svc.DaListaDisciplinasHabilitacoesDataTable(IDTurma, IDAluno, ApplicationHelper.GetFromApplication().Escola.ID, ApplicationHelper.GetFromApplication().Escola_Profissional.CodigoMISI, strAgrupMatricula))

        For Each dr As DataRow In DSDisciplinas.Tables(0).Rows
            DGDisciplina.Rows.Add(CStr(dr("NomeExtenso")), True)
            ' Tag keeps the source row so printing can remove exactly the unticked subjects.
            DGDisciplina.LastRow.Tag = dr
        Next

        chkMediaCursoDecLei139.Checked = svc.checkHabilitacaoDecLei139(IDAluno)

        Dim servCurso As New DAL.CursoServiceNew
        Dim anoLetivoPort235 As Integer = servCurso.GetAnoLetivoParaPortaria235("", False)
        Dim ServTurma As New DAL.TurmaWebService
        Dim anoInicialCurso As Integer = ServTurma.GetAnoInicialCursoDaOferta_PelaOfertaOuMatriculaIDTurma(0, 0, IDTurma)
        ' A course starting in or after the returned year gets no course-average option, so a
        ' start year equal to that year also hides it.
        If anoInicialCurso >= anoLetivoPort235 Then
            chkMediaCursoDecLei139.Checked = False
            chkMediaCursoDecLei139.Visible = False
            SemMediaDecLei139 = True
        End If

        Cursor = Cursors.Default
    End Sub

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

        Dim Lista As New List(Of DataRow)

        DGDisciplina.Update()

        For Each dr As DataGridViewRow In DGDisciplina.Rows
            Dim Row As DataRow = dr.Tag
            If Not CBool(dr.Cells(1).Value) Then
                Lista.Add(Row)
            End If
        Next

        ' With every row unticked nothing would remain to print, so the dialog warns and stays
        ' open.
        If Lista.Count = DSDisciplinas.Tables(0).Rows.Count Then
            MyMsg.W("Não indicou nenhuma disciplina", "Impressões")
            Exit Sub
        End If

        For i As Integer = 0 To Lista.Count - 1
            ' Removing the rows leaves only the ticked subjects in the DataSet handed to the
            ' callback.
            DSDisciplinas.Tables(0).Rows.Remove(Lista(i))
        Next
        Dim impObs As Boolean = chkObs.Checked
        ' Ticking enrolment observations also forces the general observations flag on.
        If chkObsMatricula.Checked Then
            impObs = True
        End If
        If PodeImprimir IsNot Nothing Then
            PodeImprimir(CkbFCT.Checked, CkbPAP.Checked, impObs, chkMedia.Checked, DSDisciplinas, chkWord.Checked, chkMediaCursoDecLei139.Checked, chkLetraPreta.Checked, chkObsMatricula.Checked)
        End If
        Dispose()
        Close()

    End Sub

    Private Sub chkMedia_CheckedChanged(sender As Object, e As EventArgs) Handles chkMedia.CheckedChanged
        ' Visible only while the average is requested and the course start year is before the
        ' cutoff.
        chkMediaCursoDecLei139.Visible = chkMedia.Checked AndAlso Not SemMediaDecLei139
    End Sub


End Class
