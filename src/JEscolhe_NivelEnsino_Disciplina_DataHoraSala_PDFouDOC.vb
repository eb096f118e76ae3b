' Collects the options for printing a student map (date and time, room, teaching level,
' discipline, exam phase, school, and PDF or Word output) and hands them, with the chosen
' students, to whoever handles SelecionouOpcoes. Load fills the rooms, levels, schools and phases.
' Choosing a level loads its disciplines, and choosing a discipline or phase reloads the student
' grid from ImpressoesService. The grid's DataTable is the state shared between FillStudents and
' btnSave_Click: each print sends only the ticked students, then records the room on them and
' unticks them, so rooms can be assigned batch by batch.
#Region " Imports "

Imports InovarServices
Imports InovarServices.GLOBAL_
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web

#End Region

Public Class JEscolhe_NivelEnsino_Disciplina_DataHoraSala_PDFouDOC
    Inherits FormBase

#Region " Events "

    ''' <summary>
    ''' Arguments in order: date, time text, room name, discipline name, discipline code, level
    ''' text, phase, school name, address, postcode line, school code, table of selected students,
    ''' output format and file extension.
    ''' </summary>
    Public Event SelecionouOpcoes As Action(Of Date, String, String, String, Integer, String, Integer, String, String, String, Integer, DataTable, DownloadContentType, String)

#End Region

#Region " Form Load "

    Private Sub JEscolhe_Ano_Disciplina_DataHoraSala_PDFouDOC_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The format group is usable only when the configuration allows Word output; PDF is
        ' checked next so a format is set even when the group is disabled.
        gbFormato.Enabled = ApplicationHelper.GetFromApplication.Config.PermiteImpressaoWord

        Me.rbtPDF.Checked = True

        Me.dtpData.Value = Now
        Me.mtxtHora.Text = Now.ToShortTimeString

        'Preenche combo das salas
        PreencheSalas()
        ' Preenche nivel ensino         
        PreencheNivelEnsino()
        'Preencher escolas
        PreencheEscolas()
        'preeche fases
        PreencheFases()

    End Sub

#End Region

#Region "Dados"
    Private Sub PreencheSalas()
        Dim _schSrv As New HorariosService
        ' Maps room id to room name; the dictionary becomes a Key/Value table for the combo.
        Dim hash As Dictionary(Of Integer, String) = SalasService.HashSalasSimples(True)
        cmbSala.SetDataSource(hash.ToDataTable, "Key", "Value")
    End Sub

    Private Sub PreencheNivelEnsino()
        Dim _Session = SessionHelper.GetFromSession

        ' Only these two levels are offered, so the combo can hold nothing else.
        Dim listNiveisEnsino As List(Of NivelEnsino) = _
            {NivelEnsino.CICLO_2, _
             NivelEnsino.CICLO_3}.ToList
        Dim dt As New DataTable
        dt.Columns.Add("Key", GetType(Integer))
        dt.Columns.Add("Value", GetType(String))
        dt.AcceptChanges()

        For Each Ciclo In listNiveisEnsino
            dt.Rows.Add(Utils.CInteger(Ciclo), Ciclo.GetDescription)
        Next
        dt.AcceptChanges()

        cmbNivel.SetDataSource(dt, "Key", "Value")

        ' Preselects the session's report level only if it is one of the offered levels. Setting
        ' SelectedValue raises SelectedValueChanged, which loads that level's disciplines unless
        ' the handler skips it.
        If Not IsNothing(_Session.Report.FK_NivelEnsino) AndAlso listNiveisEnsino.Contains(_Session.Report.FK_NivelEnsino) Then
            cmbNivel.SelectedValue = _Session.Report.FK_NivelEnsino
        End If

    End Sub

    Private Sub PreencheEscolas()
        Dim utilsServ As New InovarServices.GLOBAL_.UtilService
        Dim dt As DataTable = UiExtensions.BuildDataTable("Key", GetType(Integer), _
                                                      "Value", GetType(String), _
                                                      "Morada", GetType(String), _
                                                      "CP", GetType(String), _
                                                       "Codigo", GetType(Integer))


        Dim dtdtoCDPostal As DALDTOs.DTOCodigoPostal
        ' Builds the postcode line, e.g. CP4 4700 and CP3 123 give "4700-123 " followed by the
        ' locality.
        Dim strCP As String = "{0:d}-{1:d} {2}"

        Dim servEscola As New EscolaService

        For Each registo In servEscola.DaListaEscolaAgrupamento(ApplicationHelper.GetFromApplication.Escola.ID, True)
            ' Looks up postcode data for each school, passing an empty string when Id_CodigoPostal
            ' has no value.
            dtdtoCDPostal = utilsServ.DaDadosCodigoPostal(utilsServ.TryGetValue(registo.Id_CodigoPostal, ""))
            ' Morada, CP and Codigo ride along in hidden columns so btnSave_Click can read them
            ' from the selected row.
            dt.Rows.Add(registo.Pk_EscolaAgrupamento, registo.NomeEscola, registo.Morada, strCP.FormatWith(dtdtoCDPostal.CP4, dtdtoCDPostal.CP3, dtdtoCDPostal.Localidade), registo.CodigoEscolaMISI)
        Next

        dt.AcceptChanges()

        cmbEscola.SetDataSource(dt, "Key", "Value")
    End Sub

#End Region

#Region "Combos: Actions"

    Private Sub cmbNivel_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbNivel.SelectedValueChanged
        Dim _skip = cmbNivel.SkipSelectedValueChanged(Of Integer)()
        If _skip Then Exit Sub
        ' Clears the discipline choice before the list is replaced for the new level.
        cmbDisciplina.SelectedItem = Nothing
        PreencheDisciplinas(CInt(Me.cmbNivel.SelectedValue))
    End Sub

    Private Sub PreencheDisciplinas(ByVal pkNivel As Integer)
        Dim dt As New DataTable
        dt.Columns.Add("Key", GetType(Integer))
        dt.Columns.Add("Value", GetType(String))
        dt.Columns.Add("Codigo", GetType(Integer))
        dt.AcceptChanges()

        Dim AnoLectivo As Integer = SessionHelper.GetFromSession.AnoLectivo.Inteiro

        ' Loads the level's official disciplines twice, once with the last flag False and once
        ' with it True, and merges the two lists into one.
        Dim dic = ProvasEquivFreq.ProvasEquivFreqService.DaDisciplinasOficiaisDoNivel(pkNivel, AnoLectivo, False)
        Dim dicExt = ProvasEquivFreq.ProvasEquivFreqService.DaDisciplinasOficiaisDoNivel(pkNivel, AnoLectivo, True)

        For Each disc In dic.Values.ToList
            dt.Rows.Add(disc.FK_Disciplina, disc.Disciplina, disc.Codigo)
        Next
        For Each discExt In dicExt.Values.ToList
            ' Keeps a discipline from the second list only if its FK_Disciplina is not already in
            ' the first. If the first list has 10 and 20 and the second has 20 and 30, the rows
            ' are 10, 20 and 30, with 20 taken from the first list.
            If Not dic.Any(Function(x) x.Value.FK_Disciplina = discExt.FK_Disciplina) Then
                dt.Rows.Add(discExt.FK_Disciplina, discExt.Disciplina, discExt.Codigo)
            End If
        Next

        dt.AcceptChanges()
        cmbDisciplina.SetDataSource(dt, "Key", "Value")
    End Sub

    Private Sub PreencheFases()
        Dim dt As New DataTable
        dt.Columns.Add("Key", GetType(Integer))
        dt.Columns.Add("Value", GetType(String))
        dt.AcceptChanges()
        ' The phase is a fixed choice of 1 or 2, and its key is what FillStudents and
        ' btnSave_Click read.
        dt.Rows.Add(1, "1ª Fase")
        dt.Rows.Add(2, "2ª Fase")
        dt.AcceptChanges()
        'Preeche combo da FASE
        cmbFase.SetDataSource(dt, "Key", "Value")
    End Sub

#End Region

#Region " Form Close "

    Private Sub JEscolhe_Ano_Disciplina_DataHoraSala_PDFouDOC_FormClosing(ByVal sender As System.Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Disposes the form as it closes, so it cannot be shown again afterwards.
        Me.Dispose()
    End Sub

#End Region

#Region " Tests "

    Private Function BadDataOn() As Boolean
        Dim _Session = SessionHelper.GetFromSession
        Dim dic = New Dictionary(Of String, Boolean)

        ' Each key is the message for a missing choice, and its value is True when that combo has
        ' no selection. A True result from Utils.BadDataOn stops printing.
        dic("Não selecionou o nível de ensino.") = _
                cmbNivel.SelectedItem Is Nothing

        dic("Não selecionou a disciplina.") = _
                cmbDisciplina.SelectedItem Is Nothing

        dic("Não selecionou a sala.") = _
                cmbSala.SelectedItem Is Nothing

        dic("Não selecionou a fase.") = _
                cmbFase.SelectedItem Is Nothing

        Return Utils.BadDataOn(dic)

    End Function

#End Region

#Region " Imprimir "

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        If BadDataOn() Then Exit Sub

        Dim dt As DataTable
        Dim strSala, strNome, strEscola, strMorada, strCP, strNivel As String
        Dim intFase, intCod, intCodigoEscola As Integer

        Dim formato = DownloadContentType.UnKnown
        Dim ext As String = ""
        ' Select Case True takes the first checked button. If neither is checked, the format stays
        ' UnKnown and the extension stays empty.
        Select Case True
            Case rbtPDF.Checked
                formato = DownloadContentType.Pdf
                ext = ".pdf"
            Case rbtDoc.Checked
                formato = DownloadContentType.Doc
                ext = ".doc"
        End Select

        strSala = cmbSala.GetItemText(cmbSala.SelectedItem)
        ' The discipline code is stored as text in the row and converted here, with 0 as the
        ' fallback.
        With CType(cmbDisciplina.SelectedItem, DataRowView)
            strNome = .Try(Of String)("Value", "")
            intCod = Utils.CInteger(.Try(Of String)("Codigo", ""), 0)
        End With
        With CType(cmbEscola.SelectedItem, DataRowView)
            strEscola = .Try(Of String)("Value", "")
            strMorada = .Try(Of String)("Morada", "")
            strCP = .Try(Of String)("CP", "")
            intCodigoEscola = Utils.CInteger(.Try(Of String)("Codigo", ""))
        End With
        intFase = Utils.CInteger(CType(cmbFase.SelectedItem, DataRowView)("Key"), 0)
        strNivel = cmbNivel.GetItemText(cmbNivel.SelectedItem)

        Dim dtAlunos As DataTable = Me.DGAlunos.DataSource
        ' The copy is taken before the loop below, so the rows sent out keep their earlier rooms
        ' only; the current room travels separately as strSala.
        dt = dtAlunos.Copy

        ' Drops unticked students from the copy, so the event receives only this batch.
        dt.Rows.RemoveRange(dt.Select("Sel = False"))
        dt.AcceptChanges()
        ' On the grid's own table, appends the room and a semicolon to each ticked student, then
        ' unticks it. A student sent first to S1 and then to S2 ends with "S1;S2;", and the next
        ' batch starts with nothing ticked.
        For Each row As DataRow In dtAlunos.Select("Sel = True")
            row("Sala") = row("Sala") & (strSala & ";")
            row("Sel") = False
            row.AcceptChanges()
        Next

        RaiseEvent SelecionouOpcoes(dtpData.Value, mtxtHora.Text, strSala, strNome, intCod, strNivel, intFase, strEscola, strMorada, strCP, intCodigoEscola, dt, formato, ext)

    End Sub

#End Region

#Region " Grelha dos Alunos (FillStudents) "

    ''' <summary>
    ''' Also handles phase changes, because the student list depends on both discipline and phase.
    ''' The skip check is always made on the discipline combo.
    ''' </summary>
    Private Sub cmbDisciplina_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbDisciplina.SelectedValueChanged, cmbFase.SelectedValueChanged
        Dim _skip = cmbDisciplina.SkipSelectedValueChanged(Of Integer)()
        If _skip Then
            Exit Sub
        End If
        FillStudents()
    End Sub

    Private Sub FillStudents()

        Dim cicloSelecionado = cmbDisciplina.GetSelectedItem(Of Integer)("Key", 0)
        Dim NivelEnsino = cmbNivel.GetSelectedItem(Of Integer)("Key", 0)
        Dim Fase = cmbFase.GetSelectedItem(Of Integer)("Key", 0)
        Dim CodigoDisciplina As Integer = Utils.CInteger(CType(cmbDisciplina.SelectedItem, DataRowView).Try(Of String)("Codigo", ""), 0)

        ' The discipline key, level and phase fall back to 0 when nothing is selected. The school
        ' year comes from the session.
        Dim dt As DataTable = New ImpressoesService().ImprimirMapa134b(cicloSelecionado, CodigoDisciplina, NivelEnsino, Fase, SessionHelper.GetFromSession.AnoLectivo.Inteiro)

        ' Sala and Sel are added locally and start as empty and False. They are the columns
        ' btnSave_Click filters on and appends to.
        dt.Columns.Add("Sala", GetType(String))
        dt.Columns.Add("Sel", GetType(Boolean))
        dt.AcceptChanges()

        UiExtensions.SetValue(dt, "Sala", "")
        UiExtensions.SetValue(dt, "Sel", False)

        ' Unbinds the grid and clears its rows before binding the new table.
        Me.DGAlunos.DataSource = Nothing
        Me.DGAlunos.Rows.Clear()

        ' Only the columns defined on the grid are shown; the extra columns in the table are not
        ' added.
        Me.DGAlunos.AutoGenerateColumns = False
        Me.DGAlunos.DataSource = dt

        Me.DGAlunos.Update()

    End Sub

#End Region

#Region "Methods Escola"

    Private Sub btEditarEscola_Click(sender As Object, e As EventArgs) Handles btEditarEscola.Click
        Dim intID = CType(cmbEscola.SelectedItem, DataRowView).Try(Of Integer)("Key", 0)
        ' A key of 0 means no school is selected, so no dialog opens.
        If Not intID = 0 Then
            Dim escola As New JAdicionarEscolaDaUnidadeOrganica With {._PK_EscolaAgrupamento = intID}
            escola.PopulateForm()
            ' When the dialog reports a change, the school combo is rebuilt with fresh names,
            ' addresses and postcodes.
            AddHandler escola.EscolaAlterada, AddressOf PreencheEscolas
            escola.ShowDialog()
        End If
    End Sub

#End Region

End Class
