' A dialog for choosing the options and students for interim synthesis printouts of one class.
' PopulateForm must run first: it sets which checkboxes are visible, fills the moment combo and
' preselects one entry, then loads the class's students into the grid. The print button validates
' the choices and closes the dialog. It then packs the chosen students and checkbox states into a
' DadosSinteses object and passes it to the PodeImprimir callback. The mostraMoradaEE property is
' read inside PopulateForm, so callers set it before that call.
Imports Gizmox.WebGUI.Forms
Imports InovarServices.Profissional.P051
Imports InovarMais.Core.Web

Public Class JEscolherDadosSintesesIntercalar
    Inherits FormBase
    ''' <summary>
    ''' Callback that BtImprimir_Click invokes with the chosen options; when it is Nothing the
    ''' dialog still closes but nothing is handed on.
    ''' </summary>
    Public PodeImprimir As Action(Of DadosSinteses)
    Private _mostraMoradaEE As Boolean
    Private sMomento As MomentosDeAvaliacaoHelper


#Region " Métodos "
    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub
    ''' <summary>
    ''' PKdtoMomentoAval picks the preselected combo entry; if no listed moment has that key, the
    ''' first entry stays selected.
    ''' </summary>
    Public Sub PopulateForm(ImpressaoP051d As Boolean, MostraTodasDisciplinas As Boolean, idTurma As Integer, FKAlunoSelecionado As Integer, dtoMomentoAval As InovarServices.DALDTOs.DTOMomentoAvalIntercalar, PKdtoMomentoAval As String)
        Me.pnlSemestre.Visible = True
        Me.chkMoradaEE.Visible = Me.mostraMoradaEE
        Me.chkTodasDisciplinas.Visible = MostraTodasDisciplinas

        ' This block runs after chkMoradaEE was set from mostraMoradaEE, so the P051d layout hides
        ' it even when mostraMoradaEE is True.
        If ImpressaoP051d = True Then
            Me.chkComAvaliacaoQualit.Visible = False
            Me.chkDificuldades.Visible = False
            Me.chkEstrategias.Visible = False
            Me.chkMoradaEE.Visible = False
            Me.chkMostraOBS_DT.Visible = False
            Me.chkMostraOBS_Docente.Visible = False
            Me.chkSoComNotas.Visible = False
            Me.chkFCT.Visible = False
        End If

        Dim lst As New List(Of InovarServices.DALDTOs.DTOMomentoAvalIntercalar)
        ' A positive _MomentoBasePeriodo on the given moment sorts the list by that field, highest
        ' first; otherwise the list keeps its source order.
        If dtoMomentoAval._MomentoBasePeriodo > 0 Then
            lst = (From x In dtoMomentoAval._ListaMomentosAvalParaSelecAluno Order By x._MomentoBasePeriodo Descending).ToList
        Else
            lst = dtoMomentoAval._ListaMomentosAvalParaSelecAluno

        End If

        ' The ID column stores the whole DTO, so the combo's SelectedValue later yields the full
        ' moment object rather than a key.
        Dim dt As New DataTable
        dt.Columns.Add("ID", GetType(InovarServices.DALDTOs.DTOMomentoAvalIntercalar))
        dt.Columns.Add("Value", GetType(String))
        dt.AcceptChanges()
        Dim index As Integer = 0
        Dim SelectedIndex As Integer = 0

        For Each dto In lst
            ' Se não tiver momento de avaliação de periodo precisa que não esta preenchida a data de inicio e fim do periodo
            If dto._RegistoDeMomentoBasePeriodo = False AndAlso dto._RegistoDeMomentoBaseSemestre = False Then
                If dto._DataInicio.Year > 2000 Then
                    If dto._DataFim.Year < 2000 Then 'apémas tem inicio
                        Continue For
                    End If
                End If
                If dto._DataInicio.Year < 2000 Then
                    'Nao tem inicio
                    If dto._DataFim.Year < 2000 Then
                        Continue For
                    End If
                End If

            End If
            dt.Rows.Add(dto, dto._DescricaoMomento)

            ' index counts only rows actually added, so SelectedIndex matches the combo position
            ' even after skipped moments.
            If dto._PKMomentoAvaliacao = PKdtoMomentoAval Then
                SelectedIndex = index
            End If
            index += 1
        Next
        Gui.FillCombo(Me.cmbMomento, dt, "Value", "ID")
        Me.cmbMomento.SelectedIndex = SelectedIndex

        'precisa que alteracao de 2021
        If SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro >= 2021 Then
            Me.chkComAvaliacaoQualit.Checked = False
            Me.chkComAvaliacaoQualit.Visible = False
        End If

        FillAlunos(idTurma, FKAlunoSelecionado)
    End Sub
    ''' <summary>
    ''' The config flag NumPautaTurmaProcesso decides the order: by student name when set, otherwise
    ''' by order number. The print column starts ticked only for the row whose _FKAluno equals
    ''' FKAlunoSelecionado.
    ''' </summary>
    Private Sub FillAlunos(idTurma As Integer, FKAlunoSelecionado As Integer)
        Me.Cursor = Cursors.WaitCursor
        Me.DGSeleccaoAlunoMatriculas.Clear()
        Dim lst As List(Of InovarProfissionalDAL.DALDTOs.DTOAlunoTurma_InovarAlunos) = (New InovarProfissionalDAL.DAL.TurmaWebService()).GetListaAlunosTurma_InovarAlunos(idTurma)
        Dim lst2 As List(Of InovarProfissionalDAL.DALDTOs.DTOAlunoTurma_InovarAlunos) = New List(Of InovarProfissionalDAL.DALDTOs.DTOAlunoTurma_InovarAlunos)

        If ApplicationHelper.GetFromApplication.Config_profissional.NumPautaTurmaProcesso Then
            lst2 = lst.OrderBy(Function(x) x._NomeAluno).ToList
        Else
            lst2 = lst.OrderBy(Function(x) x._NumOrdem).ToList
        End If

        For Each dto As InovarProfissionalDAL.DALDTOs.DTOAlunoTurma_InovarAlunos In lst2
            Dim aluno = dto._NomeAluno
            Dim matriculado As Boolean = FKAlunoSelecionado = dto._FKAluno

            ' An empty enrolment situation is shown as "X".
            Me.DGSeleccaoAlunoMatriculas.Rows.Add(dto._NumOrdem, aluno, If(dto._SituacaoMatricula = "", "X", dto._SituacaoMatricula), dto._Processo, matriculado)
            With Me.DGSeleccaoAlunoMatriculas.Rows(Me.DGSeleccaoAlunoMatriculas.Rows.Count - 1)
                ' The row keeps its DTO in Tag; BtImprimir_Click reads it back from there to build
                ' the print list.
                .Tag = dto
                .Cells(dgtImprimir.Name).ToolTipText = "Imprimir"
            End With
        Next
        ' With 16 or fewer students, chkTodos is moved to a fixed left position of 759.
        If lst2.Count <= 16 Then
            Me.chkTodos.Left = 759
        End If

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Nothing closes until a moment is chosen and at least one student is ticked; each failure
    ''' shows a warning and leaves the dialog open.
    ''' </summary>
    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        If cmbMomento.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou o momento de avaliação", "Impressões")
            Exit Sub
        End If


        Dim lstAlunosParaImpressao As New List(Of InovarProfissionalDAL.DALDTOs.DTOListaAlunosDirectorTurma)
        Dim dtoAlunoTurma As InovarProfissionalDAL.DALDTOs.DTOAlunoTurma_InovarAlunos
        Dim dtoAlunoMatriculas_Impressao As InovarProfissionalDAL.DALDTOs.DTOListaAlunosDirectorTurma
        Dim DadosSinteses As DadosSinteses

        For Each dgr As Gizmox.WebGUI.Forms.DataGridViewRow In Me.DGSeleccaoAlunoMatriculas.Rows
            If CBool(dgr.Cells(dgtImprimir.Name).Value) = True Then
                dtoAlunoTurma = dgr.Tag
                dtoAlunoMatriculas_Impressao = New InovarProfissionalDAL.DALDTOs.DTOListaAlunosDirectorTurma(dtoAlunoTurma._NumOrdem, dtoAlunoTurma._FKAluno, dtoAlunoTurma._NomeAluno, dtoAlunoTurma._Idade, dtoAlunoTurma._Processo, dtoAlunoTurma._IDMatricula)
                lstAlunosParaImpressao.Add(dtoAlunoMatriculas_Impressao)
            End If
        Next

        If lstAlunosParaImpressao.Count = 0 Then
            MyMsg.W("Não indicou nenhum aluno", "Impressões")
            Exit Sub
        End If

        Me.Dispose()
        Me.Close()

        ' Options are passed by position, and hidden checkboxes still pass their Checked state;
        ' for example, chkComAvaliacaoQualit is always False from 2021 on.
        DadosSinteses = New DadosSinteses(lstAlunosParaImpressao, chkMoradaEE.Checked, chkComAvaliacaoQualit.Checked, chkMostraOBS_DT.Checked, 0, chkSoComNotas.Checked, chkAssinaturaEE.Checked, chkWord.Checked,
                                          chk_UsarDatasDoInicioPercurso.Checked, chkMostraOBS_Docente.Checked, chkFCT.Checked, chkEstrategias.Checked, chkDificuldades.Checked,
                                          chkTodasDisciplinas.Checked, False, chkMostraDominios.Checked, chkNotasDominios.Checked, chkAvalGlobal.Checked)
        ' SelectedValue is the DTO stored in the ID column of the combo's table.
        DadosSinteses.MomentoIntercalar = Me.cmbMomento.SelectedValue


        If Me.PodeImprimir IsNot Nothing Then
            Me.PodeImprimir(DadosSinteses)
        End If
    End Sub

    ''' <summary>
    ''' The grid is hidden while every row's print cell is set to match chkTodos, then shown again.
    ''' </summary>
    Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.CheckedChanged
        Me.DGSeleccaoAlunoMatriculas.Visible = False
        For Each dgr As DataGridViewRow In Me.DGSeleccaoAlunoMatriculas.Rows
            dgr.Cells(dgtImprimir.Name).Value = chkTodos.Checked
        Next
        Me.DGSeleccaoAlunoMatriculas.Visible = True
    End Sub

    ''' <summary>
    ''' Unchecking chkMostraDominios also clears and disables chkNotasDominios, so domain grades can
    ''' only be requested together with domains.
    ''' </summary>
    Private Sub chkMostraDominios_CheckedChanged(sender As Object, e As EventArgs) Handles chkMostraDominios.CheckedChanged
        If chkMostraDominios.Checked = True Then
            chkNotasDominios.Enabled = True
        Else
            chkNotasDominios.Checked = False
            chkNotasDominios.Enabled = False
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Hidden from the designer's property grid; PopulateForm reads it to decide whether
    ''' chkMoradaEE is visible.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property mostraMoradaEE As Boolean
        Get
            Return _mostraMoradaEE
        End Get
        Set(value As Boolean)
            _mostraMoradaEE = value
        End Set
    End Property

End Class
