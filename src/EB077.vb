' Produces the per-class absence listing: clicking the button validates that a class is selected,
' opens a pre-print dialog for dates, absence types and output format, and that dialog's callback
' builds one report page per class before publishing them together. The parameterless Print checks
' the selection and opens the dialog, PrintR loops over the classes, and Imprime fetches each
' class's data and adds its page. The send flag set through the interface is stored in a field and
' read only at publish time, so it must be set before Print runs.
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.GLOBAL_
Imports InovarMais.Core.Extensions
Imports Relatorios.Alunos.EB077.NomeDisciplinas

Public Class EB077
  Inherits ButtonTelerik
  Implements IAmReportButton

  ''' <summary>
  ''' The click action runs the private parameterless Print, so an on-screen click publishes with
  ''' the default send value of True.
  ''' </summary>
  Public Sub New()
    ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB077")
    ButtonToolTip = "Relação de Faltas por Turma"
    SetActionToPrintClick(AddressOf Print)
  End Sub

  Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
    Get
      Return ButtonToolTip
    End Get
  End Property

  Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
    Get
      Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
    End Get
  End Property

  ''' <summary>
  ''' Defaults to True and is overwritten only by Print(send); PrintR later passes it to
  ''' PublishWithFileName.
  ''' </summary>
  Private _send As Boolean = True
  Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    _send = send
    Print()
  End Sub

  Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
    Get
      ' An empty array means no teaching level is listed for this report.
      Return {}
    End Get
  End Property

  ''' <summary>
  ''' Every ReportDataNeeded value starts as False so the dictionary has a key for each member, and
  ''' only Turma and Turmas are switched on.
  ''' </summary>
  Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
    Get
      Dim dictionaryNeeded As New Dictionary(Of ReportDataNeeded, Boolean)
      For Each neededDataItem As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
        dictionaryNeeded(neededDataItem) = False
      Next

      dictionaryNeeded(ReportDataNeeded.Turma) = True
      dictionaryNeeded(ReportDataNeeded.Turmas) = True
      Return dictionaryNeeded
    End Get
  End Property

  Private Sub Print()
    Dim sessionHelper As SessionHelper = SessionHelper.GetFromSession()
    ' Zero in FK_Turma means no single class is chosen, so printing stops only when neither a
    ' single class nor a list of classes is available.
    If sessionHelper.Report.FK_Turma = 0 AndAlso sessionHelper.Report.Turmas.Count = 0 Then
      MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
      Exit Sub
    End If

    Dim todosFKsTurmas = sessionHelper.Report.Turmas.Keys.ToList()
    ' FK_Turma is always appended, even when it is zero or already among the keys, so the level
    ' check covers both the list and the single selection.
    todosFKsTurmas.Add(sessionHelper.Report.FK_Turma)


    Dim dictionaryNiveisHasFKTurma = New TurmaServiceNovoLayout().VerificaAnoTurmaPelasTurmas(todosFKsTurmas)
    ' If any class belongs to PreEscolar or JardimInfancia, min/max date validation is switched
    ' off for the whole run; for example, one kindergarten class among five secondary classes
    ' disables it.
    Dim consideraMaxMins = Not dictionaryNiveisHasFKTurma.Any(Function(x) x.Value(NivelEnsino.PreEscolar) OrElse x.Value(NivelEnsino.JardimInfancia))

    Dim params = New PreImpressao_DataInicio_DataTermo.TypedParams() With {.ValidateMinMaxDates = consideraMaxMins}
    ' PrintR is not called here; it runs as a callback once the user confirms the options chosen
    ' in this dialog.
    PrePrint.Open(
            AddressOf PrintR,
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.DataInicio_DataTermo, New Object() {params}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComFaltasApoio, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComFaltasAtividadesNaoLetivas, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC_Excel, New Object() {})
    )
  End Sub

  Private _pdf As Byte()
  Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    Get
      Return _pdf
    End Get
  End Property

  Private Sub PrintR(options As PrePrintDTO)
    Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
    Dim sessionHelper As SessionHelper = SessionHelper.GetFromSession()
    ' A non-empty class list takes priority, and FK_Turma is ignored in that case; it is printed
    ' only when the list is empty.
    If sessionHelper.Report.Turmas.Count > 0 Then
      For Each Turma As KeyValuePair(Of Integer, String) In sessionHelper.Report.Turmas
        Imprime(Turma.Key, options.DataInicio, options.DataTermo, options.ComFaltasApoio, options.ComFaltasAtividadesNaoLetivas, options.Formato)
      Next
    Else
      Imprime(sessionHelper.Report.FK_Turma, options.DataInicio, options.DataTermo, options.ComFaltasApoio, options.ComFaltasAtividadesNaoLetivas, options.Formato)
    End If
    ' Publishing happens once, after every Imprime call has added its page, and the returned bytes
    ' are kept for the PDF property.
    _pdf = PublishWithFileName(_send, options, NomeReduzidoRelatorio)
    Cursor = Gizmox.WebGUI.Forms.Cursors.Default
  End Sub

  Private Sub Imprime(pkTurma As Integer, dataInicio As Date, dataTermo As Date, comFaltasApoio As Boolean, comFaltasAtv As Boolean, format As InovarMais.Core.[Shared].DownloadContentType)
    Dim serv = New InovarServices.EnsinoBasico.Impressao.EB077()
    Dim escolaService = New EscolaService()
    Dim tservice = New InovarServices.EnsinoBasico.TurmaService()
    Dim app = ApplicationHelper.GetFromApplication()
    Dim ses = SessionHelper.GetFromSession()
    Dim td As DataTable = serv.Listar(pkTurma, app.Config.NumPautaTurmaProcesso, dataInicio, dataTermo, app.Config.OrdenarPautaAlfabeticamente, ses.AnoLectivo.Periodo, comFaltasApoio, comFaltasAtv)
    ' A class with no rows for the period adds no page and is skipped silently.
    If td.Rows.Count = 0 Then Exit Sub

    Dim relatorio = New Relatorios.Alunos.EB077(New Relatorios.Alunos.EB077.Construtor() With {
        .IDRelatorio = NomeReduzidoRelatorio,
        .Escola = escolaService.DaNomeEscolaPelaTurma(pkTurma),
        .Turma = tservice.DaDesignacaoTurma(pkTurma),
        .Ano = tservice.DaNomeAnoTurma(pkTurma),
        .DataInicio = dataInicio.To_ddmmyyyy_ZeroPadded(),
        .DataTermo = dataTermo.To_ddmmyyyy_ZeroPadded(),
        .OrgaoGestao = app.Escola.TipoOrgaoGestao & ":",
        .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(tservice.GetFKAnoDaTurma(pkTurma)),
        .LocalidadeEscola = UtilsNewLayout.GetLocalidadeEscola()
    })

    ' Subject header names are taken from the first data row of every column whose name contains
    ' "Disc_", so the header reflects that row's values.
    Dim NomeDisciplinas As New Dictionary(Of String, Object)
    For Each x As DataColumn In td.Columns
      If x.ColumnName.Contains("Disc_") = True Then
        NomeDisciplinas(x.ColumnName) = CStr(td.Rows(0)(x.ColumnName))
      End If
    Next

    Dim servGlobal As New InovarServices.GLOBAL_.UtilService


    Dim R77 As New Relatorios.Alunos.EB077.NomeDisciplinas
    ' The dictionary keys are the column names, and they are copied onto matching members of the
    ' NomeDisciplinas object used as the table header.
    servGlobal.SetValuesOfDictionaryTo(Of Relatorios.Alunos.EB077.NomeDisciplinas)(NomeDisciplinas, R77)

    relatorio.SetCabecalhoDaTabela(R77)
    relatorio.AddSource(td)

    ' Pages accumulate on the button and are published later by PrintR; the format comes from the
    ' pre-print options.
    AddPage(relatorio, format, False)
  End Sub


End Class
