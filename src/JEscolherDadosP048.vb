' A dialog lets the user tick students of a class, choose an output format and optionally a date
' range, then passes those choices to a callback set by the caller. PopulateForm must run first.
' It reads the school-year bounds from the session, loads the class roster with one enrollment
' pre-ticked, and sets the date pickers to those bounds. The print button checks the range against
' the stored bounds, collects the DTOs of the ticked rows, closes the form and invokes
' PodeImprimir.
Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarMais.Core.Web
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL.Extensions

Public Class JEscolherDadosP048
    ''' <summary>
    ''' Receives the format, whether date filtering is on, the start date, the end date and the
    ''' ticked students. If it is left unassigned, printing only closes the form.
    ''' </summary>
    Public PodeImprimir As Action(Of DownloadContentType, Boolean, Date, Date, List(Of DTOListaAlunosDirectorTurma))
    ''' <summary>
    ''' Set by PopulateForm from the start of the first period and the end of the third period.
    ''' These serve both as picker defaults and as the allowed range.
    ''' </summary>
    Dim _DataMinima As Date
    Dim _DataMaxima As Date
    ''' <summary>
    ''' The enrollment whose row starts ticked. It keeps the default of 0 until PopulateForm assigns
    ''' it.
    ''' </summary>
    Dim _IDMatricula As Integer = 0

    Public Sub PopulateForm(ByVal IDTurma As Integer, ByVal IDMatricula As Integer)
        With SessionHelper.GetFromSession()
            _DataMinima = .AnoLectivoProfissional.AnoLectivoInicio1Periodo.Date
            _DataMaxima = .AnoLectivoProfissional.AnoLectivoFim3Periodo.Date
        End With

        ' This must be assigned before the grid is filled, because the fill compares each
        ' student's enrollment id against it.
        _IDMatricula = IDMatricula
        FillDGResultadosPesquisa(IDTurma)
        DTPDataInicio.Value = _DataMinima
        DTPDataFim.Value = _DataMaxima
    End Sub
    Public Sub FillDGResultadosPesquisa(ByVal IDTurma As Integer)
        Me.Cursor = Cursors.WaitCursor
        ' Clearing first stops repeated calls from appending duplicate rows.
        DGAlunos.Clear()

        Dim Service As New TurmaService
        Dim ListaAlunos As List(Of DTOListaAlunosDirectorTurma) = Service.DaListaAlunosTurma(IDTurma)
        For Each Aluno In ListaAlunos
            Dim Selecionado As Boolean = False
            If (Aluno.IDMatricula = _IDMatricula) Then Selecionado = True

            ' Columns are process number, name and print tick. BtImprimir_Click reads the tick by
            ' index 2.
            DGAlunos.Rows.Add({Aluno.Processo, Aluno.NomeAluno, Selecionado})
            ' The tag keeps the student's DTO with its row, so the row still yields the right
            ' student after the sort below.
            DGAlunos.LastRow.Tag = Aluno
        Next

        DGAlunos.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True
        DGAlunos.AutoResizeRows()
        DGAlunos.Sort(DGAlunos.Columns("dgtNome"), System.ComponentModel.ListSortDirection.Ascending)

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The three format boxes act as a radio group. Unticking one does not tick another, so all can
    ''' be off.
    ''' </summary>
    Private Sub CkbPDF_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkbPDF.CheckedChanged
        If CkbPDF.Checked = True Then
            chkWord.Checked = False
            CkbExcel.Checked = False
        End If
    End Sub
    Private Sub CkbExcel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkbExcel.CheckedChanged
        If CkbExcel.Checked = True Then
            chkWord.Checked = False
            CkbPDF.Checked = False
        End If
    End Sub
    Private Sub chkWord_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWord.CheckedChanged
        If chkWord.Checked = True Then
            CkbExcel.Checked = False
            CkbPDF.Checked = False
        End If
    End Sub

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        ' PDF is the fallback when no format box is ticked.
        Dim TipoImpressao As DownloadContentType = DownloadContentType.PDF
        If chkWord.Checked = True Then _
            TipoImpressao = DownloadContentType.DOC
        If CkbExcel.Checked = True Then _
            TipoImpressao = DownloadContentType.XLS

        ' Bounds are only checked when filtering is on. For example, with bounds 15/09 to 30/06, a
        ' start of 01/09 fails the minimum check and the form stays open.
        If chkEntreDatas.Checked = True Then
            If DTPDataInicio.Value.Date > DTPDataFim.Value.Date Then
                MyMsg.W("A data de início não pode ser maior do que a data de fim.", "Validação de informação")
                Exit Sub
            End If
            If DTPDataInicio.Value.Date < _DataMinima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & _DataMinima.To_ddmmyyyy_ZeroPadded & "' e '" & _DataMaxima.To_ddmmyyyy_ZeroPadded & "'.", "Validação de informação")
                Exit Sub
            End If
            If DTPDataInicio.Value.Date > _DataMaxima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & _DataMinima.To_ddmmyyyy_ZeroPadded & "' e '" & _DataMaxima.To_ddmmyyyy_ZeroPadded & "'.", "Validação de informação")
                Exit Sub
            End If
            If DTPDataFim.Value.Date < _DataMinima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & _DataMinima.To_ddmmyyyy_ZeroPadded & "' e '" & _DataMaxima.To_ddmmyyyy_ZeroPadded & "'.", "Validação de informação")
                Exit Sub
            End If
            If DTPDataFim.Value.Date > _DataMaxima.Date Then
                MyMsg.W("O intervalo de datas tem que estar compreendido entre '" & _DataMinima.To_ddmmyyyy_ZeroPadded & "' e '" & _DataMaxima.To_ddmmyyyy_ZeroPadded & "'.", "Validação de informação")
                Exit Sub
            End If
        End If

        Dim ListaAlunosImprimir As New List(Of DTOListaAlunosDirectorTurma)
        ' An empty grid and an empty selection both end with the same warning.
        If DGAlunos.Rows.Count = 0 Then
            MyMsg.W("Não existem alunos para imprimir", "Impressões")
            Exit Sub
        End If
        For Each Linha As DataGridViewRow In DGAlunos.Rows
            ' Only rows whose tick cell converts to True contribute their tagged DTO.
            If CBool(Linha.Cells(2).Value) = True Then
                Dim DTOLinha As DTOListaAlunosDirectorTurma = Linha.Tag
                ListaAlunosImprimir.Add(DTOLinha)
            End If
        Next

        If ListaAlunosImprimir.Count = 0 Then
            MyMsg.W("Não existem alunos para imprimir", "Impressões")
            Exit Sub
        End If

        ' Detaching the handler means this Close does not also trigger the FormClosing disposal.
        ' The form is disposed explicitly on the next lines, before the callback runs.
        RemoveHandler Me.FormClosing, AddressOf JEscolherDadosP048_FormClosing
        Me.Close()
        Me.Dispose()
        If PodeImprimir IsNot Nothing Then
            PodeImprimir(TipoImpressao, chkEntreDatas.Checked, DTPDataInicio.Value.Date, DTPDataFim.Value.Date, ListaAlunosImprimir)
        End If
    End Sub

    Private Sub chkEntreDatas_CheckedChanged(sender As Object, e As EventArgs) Handles chkEntreDatas.CheckedChanged
        PnlDatas.Visible = chkEntreDatas.Checked
    End Sub
    ''' <summary>
    ''' Sets the print tick of every row to the given value, overwriting any individual ticks.
    ''' </summary>
    Private Sub ColocaRetiraVistos(ByVal SeleccionarTodos As Boolean)
        For Each Linha As DataGridViewRow In DGAlunos.Rows
            Linha.Cells(dgtImprimir.Name).Value = SeleccionarTodos
        Next
        DGAlunos.Update()
    End Sub
    Private Sub chkTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodos.CheckedChanged
        ColocaRetiraVistos(chkTodos.Checked)
    End Sub

    ''' <summary>
    ''' Closing the form any other way disposes it without calling PodeImprimir.
    ''' </summary>
    Private Sub JEscolherDadosP048_FormClosing(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub
End Class
