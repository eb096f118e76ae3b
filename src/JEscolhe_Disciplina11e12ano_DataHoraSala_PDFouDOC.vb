' A dialog collects a date, a time, a room, an 11th or 12th-year subject and an output format,
' then passes the chosen students to a callback supplied by the caller. On load it fills the room
' and subject combos. Choosing a subject loads that subject's students into the grid with extra
' "Sala" and "Sel" columns. On save, the inputs are validated and the ticked rows are copied out.
' In the grid, the room is then appended to those rows and their tick is cleared before
' SelecionouOpcoes runs.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarMais.Core.Extensions
Imports InovarServices
Imports InovarServices.DALDTOs

Partial Public Class JEscolhe_Disciplina11e12ano_DataHoraSala_PDFouDOC
    Inherits FormBase

    ''' <summary>
    ''' Callback arguments in order: date, time text, room text, table of selected students, subject
    ''' name, year, content type and file extension. It is invoked only when assigned.
    ''' </summary>
    Public SelecionouOpcoes As Action(Of DateTime, String, String, DataTable, String, Integer, DownloadContentType, String)

#Region " EVENTOS "


    Private Sub JEscolhe_Disciplina12ano_DataHoraSala_PDFouDOC_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' PDF is checked by default, so a format is still set when Word printing is not permitted
        ' and the group is disabled.
        gbFormato.Enabled = ApplicationHelper.GetFromApplication().Config.PermiteImpressaoWord
        rbtPDF.Checked = True
        dtpData.Value = Now
        mtxtHora.Text = Now.ToShortTimeString

        'Preenche Salas (as que estão definidas no sistema, não apenas as usadas este ano)
        Call PreencheSalas()


        'Preenche Disciplinas
        Call PreencheDisciplinas()

    End Sub

    Private Sub PreencheSalas()
        Dim horarioService As New InovarServices.EnsinoBasico.HorariosService
        Dim dic = GLOBAL_.SalasService.HashSalasSimples(True)

        cmbSala.SetDataSource(dic.ToDataTable, "Key", "Value")
    End Sub

    Private Sub PreencheDisciplinas()

        Dim dt = New DataTable
        dt.Columns.Add("PK_Disciplina", GetType(Integer))
        dt.Columns.Add("Disciplina", GetType(String))
        dt.Columns.Add("DisciplinaAno", GetType(String))
        dt.Columns.Add("PK_Ano", GetType(Integer))
        dt.Columns.Add("Ano", GetType(String))
        ' The combined "PK_Disciplina#PK_Ano" value keeps each subject–year pair distinct in the
        ' combo. For example, subject 7 in year 12 gives "7#12".
        dt.Columns.Add("PK_DisciplinaPK_Ano", GetType(String))
        dt.AcceptChanges()

        Dim service As New InovarServices.EnsinoBasico.CurriculosService()
        For Each dto As DTOEB134Helper In service.DaListaDisciplinas11e12Ano(SessionHelper.GetFromSession.AnoLectivo.Inteiro)
            dt.Rows.Add(dto.PK_Disciplina, dto.Disciplina, dto.Disciplina & " (" & dto.Ano & "º ano)", dto.PK_Ano, dto.Ano, dto.PK_Disciplina & "#" & dto.PK_Ano)
        Next
        dt.AcceptChanges()


        cmbDisciplina.SetDataSource(dt, "PK_DisciplinaPK_Ano", "DisciplinaAno")

    End Sub

    Private Sub JEscolhe_Disciplina11e12ano_DataHoraSala_PDFouDOC_FormClosing(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Function BadDataOn() As Boolean

        Dim items As New Dictionary(Of String, Boolean)
        Dim sessaoH = SessionHelper.GetFromSession


        ' Each entry is True when its problem is present. btnSave_Click continues only when
        ' Utils.BadDataOn returns False.
        items("A data não pode estar fora do alcance do ano letivo ativo.") = Not (Utils.VerificaDataEntreLimites(dtpData.Value, sessaoH.AnoLectivo.Inicio1PGlobal, sessaoH.AnoLectivo.Fim3PGlobal, False))
        items("Não selecionou a disciplina.") = (cmbDisciplina.SelectedItem Is Nothing)
        items("Não selecionou a sala.") = (cmbSala.SelectedItem Is Nothing)

        Return Utils.BadDataOn(items)

    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        If Not BadDataOn() Then
            ' Select Case True takes the first checked radio button. If neither is checked, the
            ' type stays 0 and the extension stays empty.
            Dim tipoImpressao As DownloadContentType = 0
            Dim ext As String = ""
            Select Case True

                Case rbtPDF.Checked
                    tipoImpressao = DownloadContentType.Pdf
                    ext = ".pdf"

                Case rbtDoc.Checked
                    tipoImpressao = DownloadContentType.doc
                    ext = ".doc"

            End Select


            Dim sala = cmbSala.GetItemText(cmbSala.SelectedItem)

            Dim row As DataRowView = cmbDisciplina.SelectedItem
            Dim nomeDisciplina As String = row("Disciplina")
            ' "Ano" is a string column and is converted implicitly here, so a non-numeric value
            ' would throw.
            Dim ano As Integer = row("Ano")
            Dim dt As DataTable = DGAlunos.DataSource
            'O que está selecionado é para tratar depois. 
            Dim dtTemp As DataTable = dt.Copy
            ' The copy is taken before the loop below changes the grid. The callback therefore
            ' gets only the ticked rows, with their earlier Sala values.
            dtTemp.Rows.RemoveRange(dtTemp.Select("Sel = False"))
            dtTemp.AcceptChanges()

            Dim dataRows As DataRow() = dt.Select("Sel = True")
            Dim row2 As DataRow
            For Each row2 In dataRows
                With row2
                    ' Rooms accumulate with a ";" separator. For example, "" becomes "A1;" and a
                    ' later save with room B2 makes it "A1;B2;". Clearing Sel means the next save
                    ' covers only newly ticked students.
                    row2("Sala") = .Item("Sala") & (sala + ";")
                    row2("Sel") = False
                    row2.AcceptChanges()
                End With
            Next

            If Not SelecionouOpcoes Is Nothing Then
                SelecionouOpcoes.Invoke(dtpData.Value, mtxtHora.Text, sala, dtTemp, nomeDisciplina, ano, tipoImpressao, ext)
            End If
        End If
    End Sub
#End Region


    Private Sub cmbDisciplina_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbDisciplina.SelectedValueChanged
        If cmbDisciplina.SkipSelectedValueChanged(Of String)(False) Then Return

        Dim row As DataRowView = cmbDisciplina.SelectedItem
        Dim idDisciplina As Integer = row("PK_Disciplina")
        Dim idAno As Integer = row("PK_Ano")
        Dim dt As DataTable = New InovarServices.EnsinoBasico.ImpressoesService().ImprimirMapa134(idDisciplina, idAno, SessionHelper.GetFromSession.AnoLectivo.Inteiro, 0)

        ' Both columns are set up for btnSave_Click's "Sel = True" and "Sel = False" filters and
        ' its Sala concatenation.
        dt.Columns.Add("Sala", GetType(String))
        dt.Columns.Add("Sel", GetType(Boolean))
        dt.AcceptChanges()
        dt.SetValue("Sala", "")
        dt.SetValue("Sel", False)

        ' The grid is unbound and cleared before rebinding. With AutoGenerateColumns off, it keeps
        ' its predefined columns instead of generating one per table column.
        DGAlunos.DataSource = Nothing
        DGAlunos.Rows.Clear()
        DGAlunos.AutoGenerateColumns = False
        DGAlunos.DataSource = dt

        DGAlunos.Update()
    End Sub
End Class
