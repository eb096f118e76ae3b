' A dialog that gathers a date, a time, a room, a school year, a subject, a school and a set of
' ticked students, then hands them to the caller through SelecionouOpcoes. Load fills the room,
' year and school lists. Picking a year fills the subjects, and picking a school or a subject
' reloads the student grid. Save validates the input, picks PDF or Word, and passes a copy of only
' the ticked rows. The grid's DataSource must be the table built in FillStudents, because Save
' reads its Sel and Sala columns.
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports System.Collections.Generic
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico


Public Class JEscolhe_Ano_Disciplina_DataHoraSala_PDFouDOC

    ''' <summary>
    ''' Set by the caller before Save. The arguments are, in order: the date, the time text, the
    ''' room text, the filtered student table, the subject name, the year, the format and the file
    ''' extension. If it is Nothing, Save still stamps the room on the ticked rows but hands nothing
    ''' back.
    ''' </summary>
    Public SelecionouOpcoes As Action(Of DateTime, String, String, DataTable, String, Integer, DownloadContentType, String)

#Region " Load "
    Private Sub JEscolhe_Ano_Disciplina_DataHoraSala_PDFouDOC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Permite a impressão em word
        Me.gbFormato.Enabled = ApplicationHelper.GetFromApplication.Config.PermiteImpressaoWord

        Me.rbtPDF.Checked = True

        'Pesquisar data e hora actual; colocar nas respetivas caixas
        Me.dtpData.Value = Now
        ' The time is kept as short time text and is passed on as typed, without parsing.
        Me.mtxtHora.Text = Now.ToShortTimeString

        PreencheSalas()
        PreencheAnos()
        PreencheEscolas()

    End Sub
#End Region

#Region " PreencheSalas "
    Private Sub PreencheSalas()
        Dim horariosService As New HorariosService
        ' Preencher o cmb com as salas
        Dim ListaSalasDictionary As Dictionary(Of Integer, String)
        ListaSalasDictionary = GLOBAL_.SalasService.HashSalasSimples(True)
        ' The rooms dictionary, mapping id to name, becomes a Key/Value table for the combo.
        Me.cmbSala.SetDataSource(ListaSalasDictionary.ToDataTable, "Key", "Value")
    End Sub

#End Region

#Region " PreencheAnos "
    Private Sub PreencheAnos()
        Dim datatable = New DataTable
        datatable.Columns.Add("Key", GetType(Integer))
        datatable.Columns.Add("Value", GetType(String))
        datatable.AcceptChanges()

        Dim srvcSrv As New CurriculosServiceNovoLayout
        ' Lists years for the basic, pre-primary and secondary levels, filtered by the school's
        ' Acores setting.
        For Each objAno In srvcSrv.DaListaAnosNivelEnsino(ApplicationHelper.GetFromApplication.Escola.Acores, {NivelEnsino.Basico, NivelEnsino.PrePrimario, NivelEnsino.Secundário})
            datatable.Rows.Add(objAno.PK_NomeAnoEscolar, objAno.Nome)
        Next
        datatable.AcceptChanges()

        'Preenche cmb
        Me.cmbAno.SetDataSource(datatable, "Key", "Value")
    End Sub
#End Region

#Region "PreencheEscolas "
    Private Sub PreencheEscolas()
        Dim dtEscola = BuildDataTable("Key", GetType(Integer), "Value", GetType(String))
        Dim escolaService = New GLOBAL_.EscolaService
        For Each objEscola In escolaService.DaListaEscolaAgrupamento(ApplicationHelper.GetFromApplication.Escola.ID, True)
            dtEscola.Rows.Add(objEscola.Pk_EscolaAgrupamento, objEscola.NomeEscola)
        Next
        dtEscola.AcceptChanges()
        Me.cmbEscola.SetDataSource(dtEscola, "Key", "Value")
    End Sub
#End Region

#Region " cmbAno_SelectedIndexChanged "
    Private Sub cmbAno_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbAno.SelectedValueChanged
        If Me.cmbAno.SkipSelectedValueChanged(Of Integer)(False) Then Exit Sub

        PreencheDisciplinas(Me.cmbAno.SelectedValue)
    End Sub
#End Region

#Region " PreencheDisciplinas "
    Private Sub PreencheDisciplinas(ByVal pkAno As Integer)
        ' Criar datatable 
        Dim datatable = New DataTable
        datatable.Columns.Add("Key", GetType(Integer))
        datatable.Columns.Add("Value", GetType(String))
        ' The Ano column lets Save read the year from the selected subject row rather than from
        ' cmbAno.
        datatable.Columns.Add("Ano", GetType(Integer))
        datatable.AcceptChanges()

        ' DATATABLE tem de ter FK & Nome
        Dim curriculosService As New CurriculosService
        ' Subjects are limited to the active school year held in the session.
        For Each objEB134Helper In curriculosService.DaListaDisciplinasDoAno(pkAno, SessionHelper.GetFromSession.AnoLectivo.Inteiro)
            datatable.Rows.Add(objEB134Helper.PK_Disciplina, objEB134Helper.Disciplina, objEB134Helper.Ano)
        Next
        datatable.AcceptChanges()

        'Preenche cmb
        Me.cmbDisciplina.SetDataSource(datatable, "Key", "Value")
    End Sub
#End Region

#Region " JEscolhe_Ano_Disciplina_DataHoraSala_PDFouDOC_FormClosing "
    Private Sub JEscolhe_Ano_Disciplina_DataHoraSala_PDFouDOC_FormClosing(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dispose()
    End Sub
#End Region

#Region "BadDataOn"
    Private Function BadDataOn() As Boolean
        Dim hash As New Dictionary(Of String, Boolean)

        Dim Sessao As SessionHelper = SessionHelper.GetFromSession()

        ' Each entry maps a message to whether its check failed, and the whole set goes to
        ' Utils.BadDataOn. The date must fall between the start of the first period and the end of
        ' the third period of the active year. The school is not checked.
        hash("A data não pode estar fora do alcance do ano letivo ativo.") = Not Utils.VerificaDataEntreLimites(dtpData.Value, Sessao.AnoLectivo.Inicio1PGlobal, Sessao.AnoLectivo.Fim3PGlobal, False)
        hash("Não selecionou o ano.") = Me.cmbAno.SelectedItem Is Nothing
        hash("Não selecionou a disciplina.") = Me.cmbDisciplina.SelectedItem Is Nothing
        hash("Não selecionou a sala.") = Me.cmbSala.SelectedItem Is Nothing


        Return Utils.BadDataOn(hash)

    End Function
#End Region

#Region " btnSave_Click "
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        'Verificações
        If BadDataOn() = True Then Exit Sub

        ' If neither radio button is checked, the format keeps its default and the extension stays
        ' empty.
        Dim str_format As DownloadContentType = Nothing
        Dim str_downloadcontent_ext As String = ""

        Select Case True
            Case Me.rbtPDF.Checked
                str_format = DownloadContentType.Pdf
                str_downloadcontent_ext = ".pdf"
            Case Me.rbtDoc.Checked
                str_format = DownloadContentType.Word
                str_downloadcontent_ext = ".doc"
        End Select


        Dim str_Sala As String = Me.cmbSala.GetItemText(Me.cmbSala.SelectedItem)


        ' SelectedItem is a DataRowView over the table from PreencheDisciplinas, so the Value and
        ' Ano columns exist. The Integer year is turned into text here and converted back when
        ' passed to the callback.
        Dim row As DataRowView = Me.cmbDisciplina.SelectedItem
        Dim str_Disciplina As String = row("Value")
        Dim str_ano As String = row("Ano")

        Dim dt As DataTable = Me.DGAlunos.DataSource

        'Recolher tabela  e uniformizar campos
        Dim tbEB134Show As DataTable = dt.Copy

        Dim drs As DataRowCollection = tbEB134Show.Rows
        ' Drops the unticked rows from the copy only.
        drs.RemoveRange(tbEB134Show.Select("Sel = False"))
        tbEB134Show.AcceptChanges()

        ' The room is appended with a ";" separator. For example, Sala "" saved with room "S1"
        ' becomes "S1;", and a later save with "S2" makes it "S1;S2;". Sel is then cleared so the
        ' next selection starts empty.
        For Each dr In dt.Select("Sel = True")
            ' Colocar em sequência caso existam vários comando com a mesma checkbox
            With dr
                dr("Sala") = .Item("Sala") & (str_Sala & ";")
                dr("Sel") = False
                dr.AcceptChanges()
            End With
        Next

        If SelecionouOpcoes IsNot Nothing Then
            SelecionouOpcoes.Invoke(Me.dtpData.Value, Me.mtxtHora.Text, str_Sala, tbEB134Show, str_Disciplina, str_ano, str_format, str_downloadcontent_ext)
        End If

    End Sub

#End Region

#Region "cmbEscola_SelectedValueChanged"
    Private Sub cmbEscola_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbEscola.SelectedValueChanged
        If Me.cmbEscola.SkipSelectedValueChanged(Of Integer)(True) Then Exit Sub

        FillStudents()
    End Sub

#End Region

#Region "CmbDisciplina_SelectedValueChanged "
    Private Sub cmbDisciplina_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbDisciplina.SelectedValueChanged
        If Me.cmbDisciplina.SkipSelectedValueChanged(Of Integer)(False) Then Exit Sub

        FillStudents()
    End Sub
#End Region

#Region "FillStudents "
    Private Sub FillStudents()

        ' A combo with no selection yields key 0.
        Dim pk_Disciplina As Integer = Me.cmbDisciplina.GetSelectedItem(Of Integer)("Key", 0)
        Dim pk_AnoEscolar As Integer = Me.cmbAno.GetSelectedItem(Of Integer)("Key", 0)
        Dim pk_Escola As Integer = Me.cmbEscola.GetSelectedItem(Of Integer)("Key", 0)
        ' Loads the map rows for the chosen subject, year and school in the session's school year.
        Dim datatableB134 As DataTable = New ImpressoesService().ImprimirMapa134(pk_Disciplina, pk_AnoEscolar, SessionHelper.GetFromSession.AnoLectivo.Inteiro, pk_Escola)
        'Adicionar após getDatatable 
        datatableB134.Columns.Add("Sala", GetType(String))
        datatableB134.Columns.Add("Sel", GetType(Boolean))
        datatableB134.AcceptChanges()
        ' Sala starts as an empty string so that Save's appends build on text from the first save.
        datatableB134.SetValue("Sala", "")
        datatableB134.SetValue("Sel", False)

        ' The old source is unbound before rebinding, and AutoGenerateColumns is False so only the
        ' designer's columns are shown.
        DGAlunos.DataSource = Nothing
        DGAlunos.Rows.Clear()
        DGAlunos.AutoGenerateColumns = False

        ' Preenchimento
        DGAlunos.DataSource = datatableB134
        Me.DGAlunos.Update()
    End Sub
#End Region

End Class
