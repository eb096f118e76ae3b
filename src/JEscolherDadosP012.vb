' A dialog that collects a month and a set of printing options for one class, and optionally a
' hand-picked list of students, then passes them to the PodeImprimir callback. DT_Meses should be
' assigned before PopulateForm, which binds the month combo to it and stores the class key.
' Ticking student selection loads the class roster into the grid. The print button validates,
' copies every choice, closes and disposes the form, and only then invokes the callback.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs

Partial Public Class JEscolherDadosP012
    Inherits FormBase
    ''' <summary>
    ''' Called with the month value and text, then these flags in order: recovered absences, number
    ''' of hours, all classes, Excel, FCT hours, recovery by absence date, FCT attendance, and
    ''' finally the enrolment IDs, which stay empty unless student selection was ticked.
    ''' </summary>
    Public PodeImprimir As Action(Of Integer, String, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, List(Of Integer))
    Private _DT_Meses As DataTable
    Private _MostraTipoRecuperacao As Boolean = False
    Private _FKTurma As Integer = 0

    <System.ComponentModel.Browsable(False)>
    Public Property DT_Meses() As DataTable
        Get
            Return _DT_Meses
        End Get
        Set(value As DataTable)
            _DT_Meses = value
        End Set
    End Property

    Public Sub PopulateForm(ByVal FKTurma As Integer)
        _FKTurma = FKTurma
        ' Enables the recovery-type panel, which CkbFaltasRecuperadas_CheckedChanged shows only
        ' while this flag is set.
        _MostraTipoRecuperacao = True

        If _MostraTipoRecuperacao Then
            ' Chooses the default recovery date by school year: 2019 or later ticks the
            ' absence-date box, and 2018 ticks the measure-date box.
            If SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro >= 2019 Then
                Me.chkRecupPelaDataFalta.Checked = True
            Else
                Me.chkRecupPelaDataMedida.Checked = True
            End If
        End If

        Gui.FillCombo(cmbNomeMes, DT_Meses, "Mes", "PK_Mes")
        ' Leaves no month selected, so the user must pick one before the print button accepts the
        ' form.
        cmbNomeMes.SelectedItem = Nothing
    End Sub

    Public Sub FillDGResultadosPesquisa()
        ' The roster loads only while the grid is empty, so switching selection off and on keeps
        ' the students already ticked.
        If DGAlunos.Rows.Count <= 0 Then
            Cursor = Cursors.WaitCursor
            DGAlunos.Clear()

            Dim processos As List(Of DTOListaAlunosDirectorTurma)
            processos = (New TurmaService).DaListaAlunosTurma(_FKTurma)
            For Each auxProcesso As DTOListaAlunosDirectorTurma In processos
                ' The third cell starts at 0, which CBool reads as an unticked print box.
                DGAlunos.Rows.Add(auxProcesso.Processo, auxProcesso.NomeAluno, 0)
                ' The row keeps its DTO so the print button can read IDMatricula from it.
                DGAlunos.LastRow.Tag = auxProcesso
            Next
            DGAlunos.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True
            DGAlunos.AutoResizeRows()
            DGAlunos.Sort(DGAlunos.Columns("dgtNome"), System.ComponentModel.ListSortDirection.Ascending)

            Cursor = Cursors.Default
        End If
    End Sub

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        If cmbNomeMes.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou o mês.", "Mês para impressão")
            cmbNomeMes.Focus()
            Exit Sub
        End If

        Dim listaAlunos As New List(Of Integer)
        If chkSelecionarAlunos.Checked Then
            For Each Row As DataGridViewRow In DGAlunos.Rows
                If CBool(Row.Cells(Me.dgtImprimir.Name).Value) Then
                    Dim processo As DTOListaAlunosDirectorTurma = Row.Tag
                    listaAlunos.Add(processo.IDMatricula)
                End If
            Next
            ' When selection is on but no student is ticked, the dialog stays open.
            If listaAlunos.Count = 0 Then
                MyMsg.W("Não indicou nenhum aluno.")
                Exit Sub
            End If
        End If

        ' The chosen values are read before the form is closed and disposed.
        Dim mesValor As Object = Me.cmbNomeMes.SelectedValue
        Dim mesTexto As String = cmbNomeMes.GetItemText(cmbNomeMes.SelectedItem)
        Dim faltasRecuperadas As Boolean = CkbFaltasRecuperadas.Checked
        Dim numHoras As Boolean = chkNumHoras.Checked
        Dim todasTurmas As Boolean = chkTodasTurmas.Checked
        Dim excel As Boolean = chkExcel.Checked
        Dim horasFCT As Boolean = chkHorasFCTSumariosNormais.Checked
        Dim recupPelaDataFalta As Boolean = chkRecupPelaDataFalta.Checked
        Dim assiduidadeFCT As Boolean = chkAssiduidadeFCT.Checked

        ' Removing the handler stops Close from running the FormClosing Dispose before the
        ' explicit Dispose on the next lines.
        RemoveHandler FormClosing, AddressOf JEscolherMes_FormClosing
        Me.Close()
        Me.Dispose()

        ' The form is already disposed here, so the callback receives only the values copied
        ' above.
        If PodeImprimir IsNot Nothing Then
            PodeImprimir.Invoke(mesValor,
                                mesTexto,
                                faltasRecuperadas,
                                numHoras,
                                todasTurmas,
                                excel,
                                horasFCT,
                                recupPelaDataFalta,
                                assiduidadeFCT,
                                listaAlunos)
        End If
    End Sub

    Private Sub JEscolherMes_FormClosing(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Ticking one recovery-date box clears the other. Unticking one does not tick the other, so
    ''' both can end up off.
    ''' </summary>
    Private Sub chkRecupPelaDataFalta_CheckedChanged(sender As Object, e As EventArgs) Handles chkRecupPelaDataFalta.CheckedChanged
        If chkRecupPelaDataFalta.Checked Then
            Me.chkRecupPelaDataMedida.Checked = False
        End If
    End Sub

    Private Sub chkRecupPelaDataMedida_CheckedChanged(sender As Object, e As EventArgs) Handles chkRecupPelaDataMedida.CheckedChanged
        If chkRecupPelaDataMedida.Checked Then
            Me.chkRecupPelaDataFalta.Checked = False
        End If
    End Sub

    Private Sub CkbFaltasRecuperadas_CheckedChanged(sender As Object, e As EventArgs) Handles CkbFaltasRecuperadas.CheckedChanged
        ' Shown only while recovered absences are ticked and the recovery type is enabled.
        Me.pnlTipoRecuperacao.Visible = CkbFaltasRecuperadas.Checked AndAlso _MostraTipoRecuperacao
    End Sub

    Private Sub chkSelecionarAlunos_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelecionarAlunos.CheckedChanged
        If chkSelecionarAlunos.Checked Then
            chkTodasTurmas.Checked = False
            FillDGResultadosPesquisa()
            ' Widens the form to show the student grid. Choosing all classes clears the selection
            ' box and narrows the form to 259.
            Width = 750
        End If
    End Sub

    Private Sub chkTodasTurmas_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodasTurmas.CheckedChanged
        If chkTodasTurmas.Checked Then
            chkSelecionarAlunos.Checked = False
            Width = 259
        End If
    End Sub
End Class
