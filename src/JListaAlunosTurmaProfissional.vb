' Shows the students of one class in a grid, lets the user tick some of them, and returns the
' ticked records through EscolheuAlunos with four option flags. The caller sets idTurma and
' mapaP018 and then calls PopulateForm, which loads the rows from TurmaService. Each row keeps its
' source record in its Tag, and btnOK_Click reads the tick in the third column.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Helpers
Imports Gizmox.WebGUI.Forms
Imports System.ComponentModel
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL

Public Class JListaAlunosTurmaProfissional
    Inherits FormBase
    ''' <summary>
    ''' The four flags come in this order: chkModulosSitX, chkAlunoPorFolha, chkExcel,
    ''' chkAnosAnteriores.
    ''' </summary>
    Public Event EscolheuAlunos As Action(Of List(Of DTOListaAlunosDirectorTurma), Boolean, Boolean, Boolean, Boolean)

    Private ServicoTurma As New TurmaService

    Public Sub New()
        InitializeComponent()
    End Sub

    Private _idTurma As Integer

    <Browsable(False)>
    Public Property idTurma() As Integer
        Get
            Return _idTurma
        End Get
        Set(value As Integer)
            _idTurma = value
        End Set
    End Property

    Private _mapaP018 As Boolean

    <Browsable(False)>
    Public Property mapaP018() As Boolean
        Get
            Return _mapaP018
        End Get
        Set(value As Boolean)
            _mapaP018 = value
        End Set
    End Property

    Public Sub PopulateForm()
        ' The option boxes are shown only when mapaP018 is set, but their Checked values are
        ' passed in the event either way.
        Me.chkAlunoPorFolha.Visible = Me.mapaP018
        Me.chkExcel.Visible = Me.mapaP018
        Me.chkAnosAnteriores.Visible = Me.mapaP018
        Me.FillDGResultadosPesquisa()
        Me.chkModulosSitX.Visible = Me.mapaP018
    End Sub

    Public Sub FillDGResultadosPesquisa()
        Me.Cursor = Cursors.WaitCursor
        Me.DGAlunos.Clear()
        Dim DTOAlunos = Me.ServicoTurma.DaListaAlunosTurma(Me.idTurma)

        For Each dto As DTOListaAlunosDirectorTurma In DTOAlunos
            ' The third cell starts at 0, so every row starts unticked, and the Tag set next is
            ' the record that btnOK_Click returns.
            Me.DGAlunos.Rows.Add(dto.Processo, dto.NomeAluno, 0)
            DGAlunos.LastRow.Tag = dto
        Next

        Me.DGAlunos.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True
        Me.DGAlunos.AutoResizeRows()
        ' Sorting by name runs after the tags are set, so each tag moves with its row.
        Me.DGAlunos.Sort(DGAlunos.Columns("dgtNome"), System.ComponentModel.ListSortDirection.Ascending)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DGResultadosPesquisa_CellClick(ByVal sender As System.Object, ByVal e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles DGAlunos.CellClick
        ' A header click gives row index -1 and leaves OK disabled.
        If e.RowIndex <> -1 Then
            Me.btnOK.Enabled = True
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim listaretorno As List(Of DTOListaAlunosDirectorTurma) = New List(Of DTOListaAlunosDirectorTurma)
        If Me.DGAlunos.Rows.Count = 0 Then
            MyMsg.W("Não existem alunos para imprimir", "Impressões")
            Return
        End If

        For Each linha As Global.Gizmox.WebGUI.Forms.DataGridViewRow In Me.DGAlunos.Rows
            ' CBool reads the initial 0 as False, so only rows the user ticked are kept.
            If CBool(linha.Cells(2).Value) = True Then
                Dim dto As DTOListaAlunosDirectorTurma = CType(linha.Tag, DTOListaAlunosDirectorTurma)
                listaretorno.Add(dto)
            End If
        Next

        If listaretorno.Count = 0 Then
            MyMsg.W("Não existem alunos para imprimir", "Impressões")
            Return
        End If

        ' The closing handler is removed first so that Close does not dispose the form inside its
        ' own closing event.
        RemoveHandler FormClosing, AddressOf JListaAlunosTurmaProfissional_FormClosing
        Me.Close()
        Me.Dispose()

        RaiseEvent EscolheuAlunos(listaretorno, Me.chkModulosSitX.Checked, Me.chkAlunoPorFolha.Checked, Me.chkExcel.Checked, Me.chkAnosAnteriores.Checked)
    End Sub

    Private Sub ColocaRetiraVistos(ByVal SeleccionarTodos As Boolean)
        For Each l As Global.Gizmox.WebGUI.Forms.DataGridViewRow In Me.DGAlunos.Rows
            ' Changing chkTodos overwrites every row's tick, including ticks the user set by hand.
            l.Cells(2).Value = SeleccionarTodos
        Next

        Me.DGAlunos.Update()
    End Sub

    Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.CheckedChanged
        ColocaRetiraVistos(Me.chkTodos.Checked)
    End Sub

    Private Sub JListaAlunosTurmaProfissional_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Dispose()
    End Sub

End Class
