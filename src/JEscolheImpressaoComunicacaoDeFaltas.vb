' Lets the user pick students, a date range and absence types, then produces one EB0281 report per
' checked student. The constructor's fromMail flag fixes the mode for the whole form. In mail mode
' each report becomes an attachment keyed by enrollment id and handed to the SeleccionouMapas
' callback. Otherwise the reports are merged into one PDF, or zipped as .doc files, and sent as a
' download. PopulateForm must run after construction to fill the list and the defaults.
Imports System.IO
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports EnsinoBasico.PreImpressao_TiposFaltas

Public Class JEscolheImpressaoComunicacaoDeFaltas
    Inherits FormBase

    ''' <summary>
    ''' Shared list of absence types offered in chklsbFaltas; FillTipoFaltasList turns each into a
    ''' Key/Value row.
    ''' </summary>
    Private Shared Property tiposDeFaltas As Faltas() = {Faltas.M, Faltas.P, Faltas.TPC}

    ''' <summary>
    ''' Set once in the constructor; chooses the button look, whether grpBoxFormato is shown, and
    ''' which save path btnSave_Click runs.
    ''' </summary>
    Private Property FromMail As Boolean

    Dim dirtyWarning As New WarningOnDirty

    Sub New(ByVal fromMail As Boolean)
        InitializeComponent()
        Me.FromMail = fromMail
        If fromMail Then
            Me.ToolTip1.SetToolTip(btnSave, "Gravar")
            btnSave.CustomTemplate = "BtGravar_Style"
        Else
            Me.ToolTip1.SetToolTip(btnSave, "Imprimir")
            btnSave.CustomTemplate = "BtImprime_Style"
        End If
        Style.Styler.ForceApply(Me)
    End Sub
    ''' <summary>
    ''' Defaults the range to the session's first-period start up to today, then fills the
    ''' absence-type checklist and the student rows.
    ''' </summary>
    Sub PopulateForm(ByVal lAlunos As List(Of DTOAlunoTurmaParaEmail))
        Dim SessionInfo = SessionHelper.GetFromSession
        Dim dataInicial = SessionInfo.AnoLectivo.Inicio1PGlobal

        grpBoxFormato.Visible = Not FromMail


        dtpInicio.Value = dataInicial
        dtpTermo.Value = Now.Date

        ' The recovered-absences choice is shown only when, among the students' classes, at least
        ' one returned entry is true for the 1º or 2º Ciclo level.
        gbRecuperacaoFaltas.Visible = (New TurmaServiceNovoLayout()).VerificaAnoTurmaPelasTurmas(lAlunos.Select(Function(x) x.PK_Turma)).
            Values.Where(Function(x) x(NivelEnsino._1º_Ciclo_EB) OrElse
                         x(NivelEnsino._2º_Ciclo_EB)).Count() > 0


        FillTipoFaltasList()
        FillAlunos(lAlunos)

        ' Dirty tracking is wired only in mail mode, after the controls are filled, so loading the
        ' defaults is not itself treated as an edit.
        If FromMail Then
            dirtyWarning.SetWarningControl(btnSave, True)
            dirtyWarning.SetControlsToHandlerWhenDirty(Me)
            dirtyWarning.SetWarningsToEnableTo(True)
        End If
    End Sub
    Private Sub FillAlunos(ByVal l As List(Of DTOAlunoTurmaParaEmail))
        l.ForEach(AddressOf AddItem)
    End Sub
    Private Sub chkAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkAll.CheckedChanged
        Dim value = chkAll.Checked
        For Each item As ListViewItem In lvAlunos.Items
            item.Checked = value
        Next
        lvAlunos.Update()
    End Sub
    ''' <summary>
    ''' Each row keeps a fixed layout that later code reads by index: the item's own cell at 0, the
    ''' name at 1 and an observations TextBox at 2. The DTO goes into Tag so GetTagInListView can
    ''' recover it.
    ''' </summary>
    Private Sub AddItem(ByVal aluno As DTOAlunoTurmaParaEmail)
        Dim lvitm As New ListViewItem()
        lvitm.Checked = aluno.Selected
        lvitm.SubItems.Add(aluno.NomeAluno)
        Dim tb As New TextBox() With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}

        lvitm.SubItems.Add(tb)

        lvAlunos.Items.Add(lvitm)

        lvitm.Tag = aluno
    End Sub
    Private Sub JEscolheImpressaoComunicacaoDeFaltas_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.DisposeChildren
        Me.DisposeChildren
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnApplyObs.Click
        If lvAlunos.SelectedItem Is Nothing Then

            MyMsg.W("Tem que selecionar o aluno!")

        Else
            MyMsg.YN("Deseja aplicar as observações do aluno selecionado aos restantes alunos?", AddressOf Aplicar)
        End If

    End Sub

    ''' <summary>
    ''' Copies the selected row's observations into every row, including the selected one,
    ''' overwriting any text already typed.
    ''' </summary>
    Private Sub Aplicar()
        Dim selectedText = TryCast(GetControlInSubControlItem(lvAlunos.SelectedItem, 2), TextBox).Text
        For Each item As ListViewItem In lvAlunos.Items
            TryCast(GetControlInSubControlItem(item, 2), TextBox).Text = selectedText
            item.Update()
        Next
        lvAlunos.Update()
    End Sub

    ''' <summary>
    ''' TryCast yields Nothing when the sub-item at that index is not a control-holding sub-item.
    ''' </summary>
    Private Function GetControlInSubControlItem(ByVal lvi As Gizmox.WebGUI.Forms.ListViewItem,
                                                ByVal subItemIndex As Integer) As Gizmox.WebGUI.Forms.Control
        Return TryCast(lvi.SubItems(subItemIndex), ListViewItem.ListViewSubControlItem).Control
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If FromMail Then
            SaveToMail()
        Else
            SaveTo()
        End If
    End Sub
    Public SeleccionouMapas As Action(Of Dictionary(Of Integer, List(Of DTOAnexoEmail)))
    ''' <summary>
    ''' The session's single Report object is overwritten for each checked student and stored with
    ''' SetToSession before Print runs. From_Comunicacoes_Email stays true for the whole loop.
    ''' </summary>
    Private Sub SaveToMail()
        Dim Dic As New Dictionary(Of Integer, List(Of DTOAnexoEmail))
        Dim Utilservice = New InovarServices.GLOBAL_.UtilService
        Dim sInfo = SessionHelper.GetFromSession
        ReportingHelper.From_Comunicacoes_Email = True
        Dim lAlunos = GetTagInListView().Where(Function(x) x.Selected)
        For Each Item In lAlunos
            Dim LDTOAnexoEmail As New List(Of DTOAnexoEmail)
            sInfo.Report.FK_Aluno = Item.FK_Aluno
            sInfo.Report.FK_Matricula = Item.IDMatricula
            sInfo.Report.Reporting_Obs_Comunicacao_De_Faltas = Item.Observacoes
            sInfo.Report.Reporting_Data_Inicio_Comunicacao_De_Faltas = dtpInicio.Value
            sInfo.Report.Reporting_Data_Termo_Comunicacao_De_Faltas = dtpTermo.Value
            sInfo.Report.Reporting_PDF_Comunicacao_De_Faltas = rbtPDF.Checked 'Sempre a True

            sInfo.Report.Reporting_Tipos_Faltas_Comunicacao_De_Faltas = chklsbFaltas.GetCheckedItemsValue(Of Faltas)("Key").ToArray

            sInfo.Report.FK_Turma = Item.PK_Turma
            sInfo.Report.TurmasStartAdd(Item.PK_Turma, String.Empty)
            sInfo.Report.EB028ComFaltasRecuperadas = Me.rbtnSimRF.Checked

            sInfo.SetToSession()
            Dim RelatorioAssunto As String = ""
            ' The attachment name is the short report name, "_", then the long name with spaces
            ' turned into underscores, then the extension. For example, "A" and "B C" in PDF mode
            ' give "A_B_C.pdf", with accents stripped.
            RelatorioAssunto = Utilservice.StripAccents(EB0281.NomeReduzidoRelatorio & "_" & Replace(EB0281.NomeExtensoRelatorio, " ", "_") & If(rbtPDF.Checked, ".pdf", ".doc"))
            EB0281.Print(False)

            ' A student whose report comes back Nothing or zero-length gets no dictionary entry. A
            ' repeated IDMatricula replaces the earlier entry.
            If Not EB0281.PDF Is Nothing AndAlso EB0281.PDF.Length Then
                LDTOAnexoEmail.Add(New DTOAnexoEmail(-1, -1, RelatorioAssunto, EB0281.PDF))
                Dic(Item.IDMatricula) = LDTOAnexoEmail
            End If

        Next
        ReportingHelper.From_Comunicacoes_Email = False
        Me.Close()
        Me.Dispose()

        ' The callback runs after the form is closed and disposed, and it may receive an empty
        ' dictionary.
        If Not SeleccionouMapas Is Nothing Then SeleccionouMapas(Dic)

    End Sub
    ''' <summary>
    ''' Same per-student parameter loop as SaveToMail, but the bytes are collected in order for a
    ''' single download.
    ''' </summary>
    Private Sub SaveTo()
        Me.Cursor = Cursors.WaitCursor
        Dim Dic As New Dictionary(Of Integer, List(Of DTOAnexoEmail))
        Dim Utilservice = New InovarServices.GLOBAL_.UtilService
        Dim sInfo = SessionHelper.GetFromSession
        ReportingHelper.From_Comunicacoes_Email = True
        Dim sufix As String = If(rbtPDF.Checked, ".pdf", ".zip")
        Dim PDF As String = ""

        Dim lAlunos = GetTagInListView().Where(Function(x) x.Selected)

        Dim files As New List(Of Byte())
        For Each Item In lAlunos
            sInfo.Report.FK_Aluno = Item.FK_Aluno
            sInfo.Report.FK_Matricula = Item.IDMatricula
            sInfo.Report.Reporting_Obs_Comunicacao_De_Faltas = Item.Observacoes
            sInfo.Report.Reporting_Data_Inicio_Comunicacao_De_Faltas = dtpInicio.Value
            sInfo.Report.Reporting_Data_Termo_Comunicacao_De_Faltas = dtpTermo.Value
            sInfo.Report.Reporting_PDF_Comunicacao_De_Faltas = rbtPDF.Checked

            sInfo.Report.Reporting_Tipos_Faltas_Comunicacao_De_Faltas = chklsbFaltas.GetCheckedItemsValue(Of Faltas)("Key").ToArray

            sInfo.Report.FK_Turma = Item.PK_Turma
            sInfo.Report.TurmasStartAdd(Item.PK_Turma, String.Empty)
            sInfo.Report.EB028ComFaltasRecuperadas = Me.rbtnSimRF.Checked

            sInfo.SetToSession()

            ' Reassigned on every pass, so the download is named from the last checked student's
            ' iteration, with .pdf or .zip.
            PDF = Utilservice.StripAccents(EB0281.NomeReduzidoRelatorio & "_" & Replace(EB0281.NomeExtensoRelatorio, " ", "_") & sufix)
            EB0281.Print(False)
            If Not EB0281.PDF Is Nothing AndAlso EB0281.PDF.Length Then

                files.Add(EB0281.PDF)
            End If


        Next

        files.RemoveAll(Function(x) x Is Nothing)
        ' When no student produced output, the flag and cursor are restored here, because the
        ' method returns before the normal reset.
        If files.Count = 0 Then
            ReportingHelper.From_Comunicacoes_Email = False
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Me.Cursor = Cursors.Default
            Return
        End If

        Dim strFiles As New List(Of Stream)
        For Each f In files
            Dim st As Stream = New IO.MemoryStream(f)
            strFiles.Add(st)

        Next
        Dim bytRelatorio As Byte()
        ' PDF mode merges all reports into one document; otherwise each stream becomes a .doc
        ' entry in one zip archive.
        If rbtPDF.Checked Then
            bytRelatorio = Utils.JuntarVariosPDFsNumSo(Me, strFiles, False)
        Else
            bytRelatorio = Zip.CompressStreamsToByteArray(strFiles, ".doc")
        End If


        Dim contentType As InovarMais.Core.Shared.DownloadContentType = If(rbtPDF.Checked, InovarMais.Core.Shared.DownloadContentType.Pdf, InovarMais.Core.Shared.DownloadContentType.Zip)
        SendFile(bytRelatorio, PDF, contentType)
        ReportingHelper.From_Comunicacoes_Email = False

        strFiles.Clean()
        Me.Cursor = Cursors.Default
    End Sub




    ''' <summary>
    ''' Each row pairs an enum value (Key) with its description (Value). The save methods read the
    ''' checked Keys back as Faltas.
    ''' </summary>
    Private Sub FillTipoFaltasList()

        Dim dtTurnos As New DataTable()
        dtTurnos.SetStructure

        For Each turnoAula In tiposDeFaltas
            dtTurnos.Rows.Add(turnoAula, InovarMais.Core.Extensions.Enums.GetDescription(turnoAula))

        Next
        dtTurnos.AcceptChanges()

        chklsbFaltas.SetDataSource(dtTurnos, "Key", "Value")

    End Sub

    ''' <summary>
    ''' Copies each row's checkbox state and observations text into its tagged DTO, so those DTOs
    ''' are changed in place. Every row is returned, and callers filter on Selected.
    ''' </summary>
    Private Function GetTagInListView() As List(Of DTOAlunoTurmaParaEmail)
        Dim l As New List(Of DTOAlunoTurmaParaEmail)
        For Each item As ListViewItem In Me.lvAlunos.Items
            Dim dat As DTOAlunoTurmaParaEmail = TryCast(item.Tag, DTOAlunoTurmaParaEmail)
            dat.Selected = item.Checked
            dat.Observacoes = TryCast(GetControlInSubControlItem(item, 2), TextBox).Text
            l.Add(dat)

        Next

        Return l
    End Function

End Class
