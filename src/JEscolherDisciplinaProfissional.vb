' Lets the user tick disciplines and pass their IDs to a print callback. PreencheListaDisciplinas
' asks CursoService for the disciplines of the session's professional school year and the
' application's school, filtered by a fixed list, and binds them to a checked list. The print
' button gathers the checked IDs, refuses an empty selection, closes and disposes the form, and
' then calls PodeImprimir. A FormClosing handler disposes the form whenever it closes. The print
' path detaches that handler before closing, so the form is disposed only by the print handler's
' own Dispose call.
Option Explicit On
Option Strict On

Imports Gizmox.WebGUI.Forms
Imports InovarDAL
Imports InovarMais.Core
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL.DAL

Public Class JEscolherDisciplinaProfissional
    Inherits InovarMais.Core.Web.FormBase

    Private ServicoCurso As New CursoService

    ''' <summary>
    ''' Optional callback that gets the checked discipline IDs; it is only reached when at least one
    ''' is checked.
    ''' </summary>
    Public PodeImprimir As Action(Of List(Of Integer))

    'Métodos Privados
    '____________________________________________________________________________________________________
    Private Sub PreencheListaDisciplinas()
        Dim dt As New DataTable
        Dim fltDisciplinas As New List(Of Integer)
        Dim disciplinas As List(Of DTODisciplinasTurma)
        Dim anolectivo As Integer
        Dim escola As Integer

        anolectivo = SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro
        escola = ApplicationHelper.GetFromApplication.Escola.ID

        Me.Cursor = Cursors.WaitCursor

        ' PRE-REQUISITOS DA QUERY
        fltDisciplinas.Add(1)
        fltDisciplinas.Add(4)

        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("Descricao", GetType(String))
        dt.AcceptChanges()

        ' The filter list holds the values 1 and 4 and is passed unchanged to the service query.
        disciplinas = ServicoCurso.DaListaDisciplinasAnoLectivo_Com_Sem_FiltroFaltas(anolectivo, escola, fltDisciplinas)

        For Each disciplina In disciplinas
            dt.Rows.Add(disciplina.Pk_Disciplina, disciplina.NomeExtenso)
            dt.AcceptChanges()
        Next

        ' Binding to the DefaultView makes each list item a DataRowView, which is why the print
        ' handler casts items back and reads the "ID" column.
        Me.lstDisciplinas.DataSource = dt.DefaultView
        Me.lstDisciplinas.DisplayMember = "Descricao"
        Me.lstDisciplinas.ValueMember = "ID"

        Me.Cursor = Cursors.Default
    End Sub

    'Métodos Públicos
    '____________________________________________________________________________________________________
    Public Sub PopulateForm()

        PreencheListaDisciplinas()

    End Sub

    'Eventos
    '____________________________________________________________________________________________________

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click

        'Se passar as validações então podemos imprimir
        Dim listaDisciplinas As New List(Of Integer)
        Dim row As DataRowView


        ' Items are walked by index so the checked state and the bound row are read for the same
        ' position.
        For i = 0 To lstDisciplinas.Items.Count - 1
            If Me.lstDisciplinas.GetItemChecked(i) = True Then
                row = CType(lstDisciplinas.Items.Item(i), DataRowView)
                listaDisciplinas.Add(CInt(row.Item("ID")))
            End If
        Next


        ' With nothing checked, the form warns and stays open for another try.
        If listaDisciplinas.Count = 0 Then
            MyMsg.W("Não indicou nenhuma disciplina.", "Impressões")
            Exit Sub
        End If


        ' Without this, Close would raise FormClosing and dispose the form before the explicit
        ' Dispose on the next lines.
        RemoveHandler FormClosing, AddressOf JEscolherDisciplinaProfissional_FormClosing

        Me.Close()
        Me.Dispose()


        If PodeImprimir IsNot Nothing Then
            PodeImprimir(listaDisciplinas)
        End If

    End Sub

    ''' <summary>
    ''' Closing by any other route, such as the window's close box, disposes the form here without
    ''' calling PodeImprimir.
    ''' </summary>
    Private Sub JEscolherDisciplinaProfissional_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub
End Class
