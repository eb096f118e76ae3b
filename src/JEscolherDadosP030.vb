' Dialog that collects a date range, an optional set of ticked students from a class, and an Excel
' flag, then hands them to the PodeImprimir callback. The caller sets Data_Minima, Data_Maxima and
' validaIntervaloDatas, then calls PopulateForm, which loads and sorts the class roster through
' TurmaWebService and fills the grid with FillDG. Each grid row keeps its student record in Tag.
' BtImprimir_Click checks the range and the selection, then closes and disposes the form, and only
' after that invokes the callback.
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports Gizmox.WebGUI.Forms

Public Class JEscolherDadosP030

    ''' <summary>
    ''' Receives the start date, the end date, the ticked enrollment IDs and the Excel checkbox
    ''' state. When it is Nothing, printing just closes the form.
    ''' </summary>
    Public PodeImprimir As Action(Of DateTime, DateTime, List(Of Integer), Boolean)

    Private _Data_Minima As Date
    Private _Data_Maxima As Date
    Private _validaIntervaloDatas As Boolean


    Private sTurma As New TurmaWebService

    Private _ListaAlunos As New List(Of DTOAlunoTurma_InovarAlunos)
    Private _DataInicial As String = ""
    ''' <summary>
    ''' False hides the grid and skips student selection, so the callback then gets an empty ID
    ''' list.
    ''' </summary>
    Private _MostraAlunos As Boolean = True

    <ComponentModel.Browsable(False)>
    Public Property Data_Minima As Date
        Get
            Return _Data_Minima
        End Get
        Set(ByVal value As Date)
            _Data_Minima = value
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property Data_Maxima As Date
        Get
            Return _Data_Maxima
        End Get
        Set(ByVal value As Date)
            _Data_Maxima = value
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property validaIntervaloDatas As Boolean
        Get
            Return _validaIntervaloDatas
        End Get
        Set(ByVal value As Boolean)
            _validaIntervaloDatas = value
        End Set
    End Property

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        If DTPDataInicio.Value > DTPDataFim.Value Then
            MyMsg.W("A data de início não pode ser maior do que a data de fim.", "Validação de informação")
            Exit Sub
        End If
        ' Range limits apply only when the config flag or validaIntervaloDatas is set. Both ends
        ' are compared by date part and the limits are inclusive, so a start equal to Data_Maxima
        ' passes, while a start one day before Data_Minima is rejected.
        If ApplicationHelper.GetFromApplication().Config_profissional.ConfigTotalFaltasPorAnoLectivo Or validaIntervaloDatas Then
            If DTPDataInicio.Value.Date < Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            Else
                If DTPDataInicio.Value.Date > Data_Maxima Then
                    MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                    Exit Sub
                End If
            End If
            If DTPDataFim.Value.Date < Data_Minima Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                Exit Sub
            Else
                If DTPDataFim.Value.Date > Data_Maxima Then
                    MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & Data_Minima & "' e '" & Data_Maxima & "'.", "Validação de informação")
                    Exit Sub
                End If
            End If
        End If

        Dim ListaAlunos As New List(Of Integer)
        If _MostraAlunos Then
            If Me.DGAlunos.Rows.Count = 0 Then
                MyMsg.W("Não existem alunos para imprimir", "Impressões")
                Exit Sub
            End If
            ' Ticked rows are mapped back to their student record through the Tag set in FillDG. A
            ' non-empty grid is not enough: at least one row must be ticked.
            For Each _row As DataGridViewRow In DGAlunos.Rows
                If _row.Cells(Me.dgtImprimir.Name).Value Then
                    Dim dto As DTOAlunoTurma_InovarAlunos = CType(_row.Tag, DTOAlunoTurma_InovarAlunos)
                    ListaAlunos.Add(dto._IDMatricula)
                End If
            Next
            If ListaAlunos.Count = 0 Then
                MyMsg.W("Não existem alunos para imprimir", "Impressões")
                Exit Sub
            End If
        End If
        ' The handler is detached first so that closing here does not also run the FormClosing
        ' Dispose before the explicit one below.
        RemoveHandler FormClosing, AddressOf EscolherDadosP030_FormClosing
        Close()
        Dispose()

        If PodeImprimir IsNot Nothing Then
            PodeImprimir.Invoke(DTPDataInicio.Value, DTPDataFim.Value, ListaAlunos, chkExcel.Checked)
        End If
    End Sub

    Private Sub DGAlunos_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGAlunos.CellClick
        ' RowIndex -1 is the header row, so only a click on a student row enables printing.
        If e.RowIndex <> -1 Then
            BtImprimir.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Covers closing by any route other than BtImprimir, which detaches this handler first.
    ''' </summary>
    Private Sub EscolherDadosP030_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dispose()
    End Sub

    Private Sub JEscolherDadosP030_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' PopulateForm fills _DataInicial, so these defaults apply only when it was not called
        ' before the form loaded. Today is used only if it lies strictly inside the limits;
        ' otherwise both pickers start at Data_Minima.
        If _DataInicial = "" Then
            If DateTime.Now > (Data_Minima) And DateTime.Now < (Data_Maxima) Then
                Me.DTPDataInicio.Value = DateTime.Now
                Me.DTPDataFim.Value = DateTime.Now
            Else
                Me.DTPDataInicio.Value = Data_Minima
                Me.DTPDataFim.Value = Data_Minima
            End If
        End If
    End Sub

    ''' <summary>
    ''' The start date comes from the caller and the end date is today. With MostraAlunos, the
    ''' roster is fetched by FKTurma and ordered by name when NumPautaTurmaProcesso is on, otherwise
    ''' by _NumOrdem.
    ''' </summary>
    Public Sub PopulateForm(DataInicio As DateTime, FKTurma As Integer, MostraAlunos As Boolean)
        Me.DTPDataInicio.Value = DataInicio
        _DataInicial = DataInicio.ToShortDateString()
        Me.DTPDataFim.Value = Date.Now
        _MostraAlunos = MostraAlunos
        If _MostraAlunos Then
            _ListaAlunos = sTurma.GetListaAlunosTurma_InovarAlunos(FKTurma)

            If ApplicationHelper.GetFromApplication().Config_profissional.NumPautaTurmaProcesso Then
                _ListaAlunos = (From x As DTOAlunoTurma_InovarAlunos In _ListaAlunos Order By x._NomeAluno).ToList
            Else
                _ListaAlunos = (From x As DTOAlunoTurma_InovarAlunos In _ListaAlunos Order By x._NumOrdem).ToList
            End If
            FillDG()
        Else
            ' Without students, the grid and the select-all box are hidden, so BtImprimir_Click
            ' skips the selection checks.
            Me.DGAlunos.Visible = False
            Me.chkTodos.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from _ListaAlunos. Each row shows the process number and the name, with
    ''' the enrollment situation and its date appended when a situation exists, and every row starts
    ''' unticked. The record goes into the row's Tag for the lookup in BtImprimir_Click.
    ''' </summary>
    Public Sub FillDG()

        Me.Cursor = Cursors.WaitCursor
        Me.DGAlunos.Clear()

        For Each _Aluno As DTOAlunoTurma_InovarAlunos In _ListaAlunos
            Dim _NomeCopleto As String = _Aluno._NomeAluno
            If _Aluno._SituacaoMatricula <> "" Then
                _NomeCopleto = _NomeCopleto & " - " & _Aluno._SituacaoMatricula & " (" & _Aluno._DataSituacaoMatricula & ")"
            End If
            Me.DGAlunos.Rows.Add(_Aluno._Processo,
                                 _NomeCopleto,
                                 False)
            Me.DGAlunos.LastRow.Tag = _Aluno

        Next

        ' Wrapping plus row auto-resize lets long names with a situation suffix show in full.
        Me.DGAlunos.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.[True]
        Me.DGAlunos.AutoResizeRows()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets every row's print cell to the given value, so chkTodos ticks or unticks all students at
    ''' once.
    ''' </summary>
    Private Sub ColocaRetiraVistos(SeleccionarTodos As Boolean)

        For Each _row As DataGridViewRow In DGAlunos.Rows
            _row.Cells(Me.dgtImprimir.Name).Value = SeleccionarTodos
        Next
        Me.DGAlunos.Update()

    End Sub

    Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.CheckedChanged
        ColocaRetiraVistos(chkTodos.Checked)
    End Sub


End Class
