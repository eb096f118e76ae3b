' A dialog that collects report options and hands them to the caller through the SelecionouOpcoes
' delegate: teaching level, school, exam phase, one class or all classes, output format and
' student-name format. On load it fills the level, school and phase combos. Changing the level or
' phase rebuilds the class combo from a table cached per level-phase key, so a repeated choice
' does not query the service again. Saving checks every combo and expands the "all classes" entry
' (-1) into the cached class keys. It then closes and disposes the form before invoking the
' delegate.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices
Imports InovarServices.EnsinoBasico

Public Class JEscolhe_NivelEnsino_Turmas_EB031e

#Region " Variaveis "


    ''' <summary>
    ''' Levels offered in cmbNivel. If still Nothing when the combo is filled, it defaults to
    ''' Secundario and Profissional. It also limits which session level may be preselected.
    ''' </summary>
    Private _lNiveisEnsinoPermitidos As List(Of InovarServices.EnsinoBasico.NivelEnsino)
    ''' <summary>
    ''' Class tables keyed by DaChave, e.g. "2-1". btnSave_Click reads the entry for the current
    ''' level and phase to expand the -1 row, so it depends on the table PreencheTurmas stored
    ''' there.
    ''' </summary>
    Private _dTurmasNivelFase As Dictionary(Of String, DataTable)
    ''' <summary>
    ''' Invoked only after the form has been closed and disposed. It receives the school name,
    ''' level, phase, class ids, content type, file extension (".pdf" or ".doc") and name format.
    ''' </summary>
    Public SelecionouOpcoes As Action(Of _
                                             String, _
                                             InovarServices.EnsinoBasico.NivelEnsino, _
                                             Int32, _
                                             List(Of Int32), _
                                             DownloadContentType, _
                                             String, _
                                             FormatoNomeAluno)
#End Region


#Region " Form "

    Private Sub JEscolhe_Ano_Disciplina_DataHoraSala_PDFouDOC_Load( _
        sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        'Permitir Impressão Word
        gbFormato.Enabled = ApplicationHelper.GetFromApplication().Config.PermiteImpressaoWord

        rbtPDF.Checked = True

        ' PreencheTurmas returns early while level or phase has no value, so classes are listed
        ' only once both combos hold one.
        PreencheNivelEnsino()
        PreencheEscolas()
        PreencheFases()
    End Sub

#End Region

#Region " Preenche Combos "

    Private Sub PreencheNivelEnsino()
        Dim sessao As SessionHelper = SessionHelper.GetFromSession
        Dim dtDados As New DataTable

        If IsNothing(_lNiveisEnsinoPermitidos) Then
            _lNiveisEnsinoPermitidos = {NivelEnsino.Secundario, NivelEnsino.Profissional}.ToList
        End If

        dtDados.Columns.Add("Key", GetType(Int32))
        dtDados.Columns.Add("Value", GetType(String))

        dtDados.AcceptChanges()

        For Each tmpNivel In _lNiveisEnsinoPermitidos
            dtDados.Rows.Add(CInteger(tmpNivel), tmpNivel.GetDescription)
        Next

        dtDados.AcceptChanges()

        cmbNivel.SetDataSource(dtDados, "Key", "Value")

        ' The session's level is preselected only when it is one of the permitted levels.
        If Not IsNothing(sessao.Report.FK_NivelEnsino) AndAlso _lNiveisEnsinoPermitidos.Contains(CType(sessao.Report.FK_NivelEnsino, NivelEnsino)) Then
            cmbNivel.SelectedValue = sessao.Report.FK_NivelEnsino
        End If

    End Sub

    Private Sub PreencheEscolas()

        Dim utilService As New InovarServices.GLOBAL_.UtilService()
        Dim dtDados As New DataTable
        dtDados.Columns.Add("Key", GetType(Int32))
        dtDados.Columns.Add("Value", GetType(String))

        dtDados.AcceptChanges()

        Dim escolaService As New InovarServices.GLOBAL_.EscolaService

        ' Schools of the grouping for the application's school ID. The key is the grouping entry's
        ' ID, but only the display name is passed on at save.
        For Each esc As InovarServices.GLOBAL_.Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo In escolaService.DaListaEscolaAgrupamento(ApplicationHelper.GetFromApplication().Escola.ID, True)
            dtDados.Rows.Add(esc.Pk_EscolaAgrupamento, esc.NomeEscola)
        Next

        dtDados.AcceptChanges()

        cmbEscola.SetDataSource(dtDados, "Key", "Value")

    End Sub

    Private Sub PreencheFases()

        Dim dtDados As New DataTable

        dtDados.Columns.Add("Key", GetType(Int32))
        dtDados.Columns.Add("Value", GetType(String))

        dtDados.AcceptChanges()

        ' Keys 1 and 2 are the phase values sent to the service and used in DaChave.
        dtDados.Rows.Add(1, "1ª Fase")
        dtDados.Rows.Add(2, "2ª Fase")

        dtDados.AcceptChanges()

        cmbFase.SetDataSource(dtDados, "Key", "Value")

    End Sub

    Private Sub cmbNivel_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles cmbNivel.SelectedValueChanged

        If cmbNivel.SkipSelectedValueChanged(Of Int32) Then Exit Sub
        ' Cleared before rebinding so a class from the previous level or phase is not kept.
        cmbTurmas.SelectedItem = Nothing
        PreencheTurmas()

    End Sub

    Private Sub cmbFase_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbFase.SelectedValueChanged

        If cmbFase.SkipSelectedValueChanged(Of Int32) Then Exit Sub
        cmbTurmas.SelectedItem = Nothing
        PreencheTurmas()

    End Sub

    Private Sub PreencheTurmas()
        If IsNothing(cmbNivel.SelectedValue) OrElse _
            IsNothing(cmbFase.SelectedValue) Then Exit Sub

        Dim nivel, fase As Int32
        Dim chave As String
        nivel = CInteger(cmbNivel.SelectedValue)
        fase = CInteger(cmbFase.SelectedValue)

        chave = DaChave(nivel, fase)

        If IsNothing(_dTurmasNivelFase) Then
            _dTurmasNivelFase = New Dictionary(Of String, DataTable)()
        End If

        'Nível e Fase já existem
        Dim dt As DataTable
        ' A cache hit rebinds the same table without calling the service.
        If _dTurmasNivelFase.ContainsKey(chave) Then
            dt = _dTurmasNivelFase(chave)
        Else
            dt = New DataTable()
            dt.Columns.Add("Key", GetType(Int32))
            dt.Columns.Add("Value", GetType(String))
            dt.AcceptChanges()

            ' Sentinel row meaning every class. btnSave_Click detects -1 and strips it after
            ' collecting the keys.
            dt.Rows.Add(-1, "Todas as turmas")
            ' Query by level, the session's school year as an integer, and phase.
            For Each turma In InovarServices.EnsinoBasico.ProvasEquivFreq.ProvasEquivFreqService.DaListaTurmasComAlunosInscritosNaFase(nivel, SessionHelper.GetFromSession().AnoLectivo.Inteiro, fase)
                dt.Rows.Add(turma.Key, turma.Value)
            Next
            dt.AcceptChanges()

            _dTurmasNivelFase(chave) = dt
        End If

        cmbTurmas.SetDataSource(dt, "Key", "Value")
    End Sub

#End Region

#Region " Guardar "

    ''' <summary>
    ''' Disposes the form when it is closed by any path other than a successful save.
    ''' </summary>
    Private Sub JEscolhe_Ano_Disciplina_DataHoraSala_PDFouDOC_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Function BadDataOn() As Boolean
        Dim BDO As New Dictionary(Of String, Boolean)
        Dim sessao As SessionHelper = SessionHelper.GetFromSession

        ' Each message maps to whether its combo lacks a selection. A True result from
        ' Utils.BadDataOn stops the save.
        BDO.Item("Não selecionou o nível de ensino.") = (cmbNivel.SelectedItem Is Nothing)
        BDO.Item("Não selecionou a turma.") = (cmbTurmas.SelectedItem Is Nothing)
        BDO.Item("Não selecionou a escola.") = (cmbEscola.SelectedItem Is Nothing)
        BDO.Item("Não selecionou a fase.") = (cmbFase.SelectedItem Is Nothing)

        Return Utils.BadDataOn(BDO)
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If BadDataOn() Then Exit Sub

        Dim contentType As DownloadContentType = Nothing
        Dim fileExtension As String = ""
        ' The first checked radio wins. If neither is checked, contentType keeps its default value
        ' and the extension stays "".
        Select Case True
            Case rbtPDF.Checked
                contentType = DownloadContentType.Pdf
                fileExtension = ".pdf"
            Case rbtDoc.Checked
                contentType = DownloadContentType.Word
                fileExtension = ".doc"
        End Select

        ' The school is passed by display name, falling back to "" via Try.
        Dim escola As String = CType(cmbEscola.SelectedItem, DataRowView).Try(Of String)("Value", "")
        Dim fase As Int32 = CInteger(CType(cmbFase.SelectedItem, DataRowView)("Key"))
        Dim nivel As NivelEnsino = CInteger(CType(cmbNivel.SelectedItem, DataRowView)("Key"))
        Dim turma As Int32 = CInteger(CType(cmbTurmas.SelectedItem, DataRowView)("Key"))
        Dim lTurmas As List(Of Int32)

        ' Example: cached keys -1, 12 and 15 give the distinct list -1, 12, 15, and removing -1
        ' leaves 12 and 15. A phase with no classes leaves an empty list, which triggers the
        ' warning below.
        If turma = -1 Then
            lTurmas = _dTurmasNivelFase(DaChave(nivel, fase)).Distinct("Key")
            lTurmas.Remove(-1)
        Else
            lTurmas = {turma}.ToList
        End If

        Dim formatonomeAluno As FormatoNomeAluno

        ' Abreviado is the fallback when neither Completo nor Omitido is checked.
        If rbtnCompleto.Checked Then
            formatonomeAluno = FormatoNomeAluno.Completo
        ElseIf rbtnOmitido.Checked Then
            formatonomeAluno = FormatoNomeAluno.Omitido
        Else
            formatonomeAluno = FormatoNomeAluno.Abreviado
        End If

        If lTurmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        ' Detaching the handler keeps Close from running the FormClosing Dispose, so Dispose runs
        ' once here, before the callback.
        RemoveHandler Me.FormClosing, AddressOf JEscolhe_Ano_Disciplina_DataHoraSala_PDFouDOC_FormClosing
        Me.Close()
        Me.Dispose()

        If Not SelecionouOpcoes Is Nothing Then SelecionouOpcoes(escola, nivel, fase, lTurmas, contentType, fileExtension, formatonomeAluno)
    End Sub

    ''' <summary>
    ''' Builds "nivel-fase", e.g. 3 and 2 give "3-2". PreencheTurmas and btnSave_Click must build
    ''' the same key for the cache lookup to succeed.
    ''' </summary>
    Private Function DaChave(nivel As Int32, fase As Int32) As String
        Return String.Format("{0}-{1}", nivel, fase)
    End Function

#End Region

End Class
