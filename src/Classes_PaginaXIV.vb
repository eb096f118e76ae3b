' Three report buttons exposed to the report framework through IAmReportButton. Two of them offer
' absence filters and class choices, and the third asks for a date range and two yes/no choices.
' Every click follows the same path. A Print routine opens the PrePrint dialog with a list of
' options, and the dialog calls back with the chosen settings. Those settings go to an ASyncTask
' as a work step that adds generated pages or content, then a finishing step that calls Publish.
' Each class keeps its own _send flag, which Print(send) sets before the click path runs, and
' stores the Publish result in _pdf for the PDF property.
Imports i9.Services
Imports i9.Services.Commons.Reports
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Forms.Office
Imports Vblib
Imports Gizmox.WebGUI.Common
Imports InovarDal
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico.Enumerados
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Enumerados.LancamentoDeNotas
Imports InovarServices.EnsinoBasico.Msg
Imports InovarServices.EnsinoBasico.ReportServices
Imports InovarMais.Core
Imports InovarMais.Core.Logic
Imports InovarMais.Core.Web
Imports InovarMais.Reporting.Dtos.EnsinoBasico

''' <summary>
''' Builds the report one class at a time. The classes come from the pre-print dialog's chooser, or,
''' without that chooser, from the class or classes already selected in the session. It calls one
''' generator per class and adds each result as a page.
''' </summary>
Public Class EB203
    Inherits ButtonTelerik
    Implements IAmReportButton
    ''' <summary>
    ''' Defaults to True. Print(send) overwrites it before the click path, and FinishPrint passes it
    ''' to Publish.
    ''' </summary>
    Dim _send As Boolean = True

    ''' <summary>
    ''' Only FinishPrint sets this field, from the Publish result. The same-named variable inside
    ''' StartPrint is a separate local and never touches this field.
    ''' </summary>
    Dim _pdf As Byte()
    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property
    ''' <summary>
    ''' Niveis de ensino aos quais está disponível este botão
    ''' </summary>
    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array: no teaching level is listed for this button.
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Entry point for callers outside the button. It records whether the result is to be sent,
    ''' then runs the same routine a click runs.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Starts with every ReportDataNeeded value set to False, so the dictionary has a key
            ' for each enum member.
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each i As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(i) = False
            Next
            ' The session's class selection is needed only when the dialog will not offer its own
            ' class chooser. With ComPrePrintTurmas False, both Turma and Turmas become True.
            dic(ReportDataNeeded.Turma) = Not _mostraPrePrintTurmas
            dic(ReportDataNeeded.Turmas) = Not _mostraPrePrintTurmas

            Return dic
        End Get
    End Property

    ''' <summary>
    ''' Defaults to the non-professional modality and no class chooser in the dialog.
    ''' </summary>
    Sub New()
        Me.New(False)
    End Sub

    ''' <summary>
    ''' Sets the modality given to classes built from the session selection in StartPrint.
    ''' </summary>
    Private _eProfissional As Boolean
    ''' <summary>
    ''' When True, classes come from the pre-print dialog instead of the session. This changes
    ''' NeededData, the check in Print and the source list in StartPrint.
    ''' </summary>
    Private _mostraPrePrintTurmas As Boolean
    Sub New(ByVal eProfissional As Boolean,
            Optional ByVal ComPrePrintTurmas As Boolean = False)

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB203") 'relatórios certificados
        ButtonToolTip = "Mapa de faltas por motivo (turma/aluno)"

        _eProfissional = eProfissional
        _mostraPrePrintTurmas = ComPrePrintTurmas

        ' Wires the click to the parameterless Print, the same routine Print(send) calls.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()

        ' Publishes the click message on the bus before any validation, so it is sent even when
        ' the warning below stops the print.
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        Dim helper = SessionHelper.GetFromSession
        ' Without the dialog's class chooser, the session must hold a class. A zero FK_Turma
        ' together with an empty Turmas collection stops here with a warning, before the dialog
        ' opens.
        If _mostraPrePrintTurmas = False AndAlso helper.Report.FK_Turma = 0 AndAlso helper.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' Options shown in the pre-print dialog. The class chooser is appended only when this
        ' button was built to offer it.
        Dim config_listOpcoes As New List(Of PrePrint.Opcao) From {PrePrint.Opcao.ApenasFaltasDaTurma,
                                                                  PrePrint.Opcao.ComFaltasApoio,
                                                                  PrePrint.Opcao.ComFaltasAtividadesNaoLetivas,
                                                                  PrePrint.Opcao.DataInicio_DataTermo,
                                                                  PrePrint.Opcao.PDF_DOC_Excel}

        If _mostraPrePrintTurmas Then
            config_listOpcoes.Add(PrePrint.Opcao.EscolheTurmas)
        End If

        ' StartPrinting is called back with the settings the user confirmed.
        PrePrint.Open(AddressOf StartPrinting,
                      config_listOpcoes.ToArray)
    End Sub

    Private Sub StartPrinting(data As PrePrintDTO)

        ' Wraps the dialog settings in a DTOReport. StartPrint also reads the session and
        ' application configuration from it through MySession and MyApp.
        Dim param As New DTOReport
        param.PrePrintConfis = data
        Dim asyncTask = New ASyncTask(300, "", Nothing)
        ' The work step StartPrint adds the pages, and FinishPrint, given as the second step,
        ' publishes them.
        asyncTask.Run(Sub() Me.StartPrint(param),
                      Sub() Me.FinishPrint(param))
    End Sub

    Private Sub StartPrint(ByVal param As DTOReport)

        Dim i As New InovarServices.EnsinoBasico.Impressao.EB203
        Dim listaTurmas As List(Of DTOTurmas)
        If _mostraPrePrintTurmas Then
            listaTurmas = param.PrePrintConfis.TurmasEscolhidas
        Else
            ' Uses the keys of the session's Turmas when it has any, otherwise a one-item list
            ' holding FK_Turma. Each key becomes a DTOTurmas with zero or empty values apart from
            ' the key and a modality taken from _eProfissional. For example, an empty Turmas with
            ' FK_Turma 57 gives a single DTOTurmas for class 57.
            listaTurmas = If(param.MySession.Report.Turmas.Any,
                           param.MySession.Report.Turmas.Keys.ToList,
                           {param.MySession.Report.FK_Turma}.ToList).
                Select(Function(pkTurma) New DTOTurmas(pkTurma, 0, 0, "", "", "", "", False, 0, "", 0, 0, 0, "", "", 0,
                                                       If(_eProfissional,
                                                          ModalidadeDeEnsino.Profissional,
                                                          ModalidadeDeEnsino.EnsinoBasico))).
                ToList
        End If
        For Each t In listaTurmas
            Dim key = t.PK_Turma
            Dim _pdf As Byte()
            ' Professional classes take their sorting, numbering and AnoCurricular123 settings
            ' from Config_profissional. Every other modality uses Config and passes no
            ' AnoCurricular123 argument.
            If t.ModalidadeEnsino_ = ModalidadeDeEnsino.Profissional Then
                _pdf = i.Imprime_Profissional(key,
                                          param.PrePrintConfis.DataInicio,
                                          param.PrePrintConfis.DataTermo,
                                          param.PrePrintConfis.ComFaltasApoio,
                                          param.PrePrintConfis.ComFaltasAtividadesNaoLetivas,
                                          param.MyApp.Config_profissional.OrdenarPautaAlfabeticamente,
                                          param.MyApp.Config_profissional.NumPautaTurmaProcesso,
                                          param.MyApp.Config_profissional.AnoCurricular123,
                                          param.PrePrintConfis.ApenasFaltasDaTurma,
                                          param.PrePrintConfis.Formato)
            Else
                _pdf = i.Imprime_Alunos(key,
                                          param.PrePrintConfis.DataInicio,
                                          param.PrePrintConfis.DataTermo,
                                          param.PrePrintConfis.ComFaltasApoio,
                                          param.PrePrintConfis.ComFaltasAtividadesNaoLetivas,
                                          param.MyApp.Config.OrdenarPautaAlfabeticamente,
                                          param.MyApp.Config.NumPautaTurmaProcesso,
                                          param.PrePrintConfis.ApenasFaltasDaTurma,
                                          param.PrePrintConfis.Formato)
            End If
            ' Each class's output is added as its own page, so pages for several classes
            ' accumulate before FinishPrint calls Publish once.
            AddPage(_pdf)
        Next
    End Sub
    Private Sub FinishPrint(ByVal param As DTOReport)
        ' Publishes what StartPrint added and keeps the result in _pdf for the PDF property.
        _pdf = Publish(_send, param.PrePrintConfis)
    End Sub
End Class
''' <summary>
''' Works from the school year rather than from the session's class. The dialog always offers the
''' class chooser, and when nothing is chosen the report covers the classes of the current year.
''' </summary>
Public Class EB203b
    Inherits ButtonTelerik
    Implements IAmReportButton
    Dim _send As Boolean = True

    Dim _pdf As Byte()
    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property
    ''' <summary>
    ''' Niveis de ensino aos quais está disponível este botão
    ''' </summary>
    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Records whether the result is to be sent, then runs the same routine a click runs.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Every ReportDataNeeded value is False, because this report takes its classes from the dialog
    ''' or the school year, not from the session selection.
    ''' </summary>
    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each i As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(i) = False
            Next
            Return dic
        End Get
    End Property

    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB203b")
        ButtonToolTip = "Mapa de faltas por motivo (ano/turma)"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
    Private Sub Print()

        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        ' The option list is fixed and always includes EscolheTurmas.
        PrePrint.Open(AddressOf StartPrinting,
                      {
                        PrePrint.Opcao.ApenasFaltasDaTurma,
                        PrePrint.Opcao.ComFaltasApoio,
                        PrePrint.Opcao.ComFaltasAtividadesNaoLetivas,
                        PrePrint.Opcao.DataInicio_DataTermo,
                        PrePrint.Opcao.EscolheTurmas,
                        PrePrint.Opcao.PDF_DOC_Excel
                      })
    End Sub

    Private Sub StartPrinting(data As PrePrintDTO)

        Dim param As New DTOReport
        param.PrePrintConfis = data
        Dim asyncTask = New ASyncTask(300, "", Nothing)
        asyncTask.Run(Sub() StartPrint(param),
                      Sub() FinishPrint(param))
    End Sub
    Private Sub StartPrint(ByVal param As DTOReport)

        Dim i As New InovarServices.EnsinoBasico.Impressao.EB203

        ' Groups the chosen classes by modality so that one generator call covers them all. For
        ' example, classes 10 and 11 of Profissional and class 20 of EnsinoBasico give
        ' {Profissional: [10, 11], EnsinoBasico: [20]}.
        If param.PrePrintConfis.TurmasEscolhidas.Any Then
            Dim planos As New Dictionary(Of ModalidadeDeEnsino, List(Of Integer))
            For Each t In param.PrePrintConfis.TurmasEscolhidas
                ' Creates a modality's list the first time it appears, so each list keeps the
                ' order in which its classes were chosen.
                If planos.ContainsKey(t.ModalidadeEnsino_) = False Then planos(t.ModalidadeEnsino_) = New List(Of Integer)
                planos(t.ModalidadeEnsino_).Add(t.PK_Turma)
            Next
            ' Converts each List(Of Integer) to IEnumerable(Of Integer) for the generator. This
            ' branch passes the school year as text.
            AddPage(i.Imprime_ParaTurmas(planos.ToDictionary(Function(k) k.Key, Function(v) v.Value.AsEnumerable),
                                         param.MySession.AnoLectivo.Texto,
                                         param.PrePrintConfis.DataInicio,
                                         param.PrePrintConfis.DataTermo,
                                         param.PrePrintConfis.ComFaltasApoio,
                                         param.PrePrintConfis.ComFaltasAtividadesNaoLetivas,
                                         param.MyApp.Config_profissional.AnoCurricular123,
                                         param.PrePrintConfis.ApenasFaltasDaTurma,
                                         param.PrePrintConfis.Formato))
        Else
            ' With no class chosen, the generator receives the school year as an integer, and its
            ' whole output is added as a single page.
            AddPage(i.Imprime_ParaTurmasDoAno(param.MySession.AnoLectivo.Inteiro,
                                              param.PrePrintConfis.DataInicio,
                                              param.PrePrintConfis.DataTermo,
                                              param.PrePrintConfis.ComFaltasApoio,
                                              param.PrePrintConfis.ComFaltasAtividadesNaoLetivas,
                                              param.MyApp.Config_profissional.AnoCurricular123,
                                              param.PrePrintConfis.ApenasFaltasDaTurma,
                                              param.PrePrintConfis.Formato))
        End If
    End Sub
    Private Sub FinishPrint(ByVal param As DTOReport)
        _pdf = Publish(_send, param.PrePrintConfis)
    End Sub

End Class
''' <summary>
''' Counts summaries per teacher over a date range and publishes the result as an xlsx download. Two
''' combos ask whether to add per-class detail and whether values are shown as periods or hour
''' totals.
''' </summary>
Public Class EB204
    Inherits ButtonTelerik_v2
    Implements IAmReportButton


    Dim _send As Boolean = True

    Dim _pdf As Byte()
    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB204")
        ButtonToolTip = "Contagem de sumários por docente"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    ''' <summary>
    ''' Niveis de ensino aos quais está disponível este botão
    ''' </summary>
    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property
    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each i As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(i) = False
            Next
            Return dic
        End Get
    End Property


    Private Sub Print()

        Dim helper = SessionHelper.GetFromSession

        Dim config_PorTurma As New PreImpressao_ComboGenerica.Config
        ' Each combo lists Tuple(Of Boolean, String) items. DisplayField and ValueField name the
        ' tuple's Item2 text and Item1 flag.
        Dim opcoesComTurmas = (From t In {Tuple.Create(False, "Não"),
                                        Tuple.Create(True, "Sim")}
                               Select t).ToList
        config_PorTurma.Dados = opcoesComTurmas
        config_PorTurma.DisplayField = "Item2"
        config_PorTurma.ValueField = "Item1"
        config_PorTurma.TituloSeccao = "Com detalhes por turma?"
        ' Only this combo is marked as requiring a selection; the hours combo leaves that setting
        ' alone.
        config_PorTurma.TemQueSeleccionarItem = True
        ' The Id is the key Imprime uses to read back the selection, so both places must build the
        ' same NomeReduzidoRelatorio plus suffix.
        config_PorTurma.Id = Me.NomeReduzidoRelatorio & "_Turma"

        Dim config_Horas As New PreImpressao_ComboGenerica.Config
        Dim opcoesComHoras = (From t In {Tuple.Create(False, "Número de tempos"),
                                         Tuple.Create(True, "Totais de horas")}
                              Select t).ToList
        config_Horas.Dados = opcoesComHoras
        config_Horas.DisplayField = "Item2"
        config_Horas.ValueField = "Item1"
        config_Horas.TituloSeccao = "Valores em:"
        config_Horas.Id = Me.NomeReduzidoRelatorio & "_Horas"


        ' Pairs each dialog option with its arguments: none for the date range, and one Config for
        ' each ComboGenerica. This lets the same option appear twice with different settings.
        Dim config_listOpcoes = (From opt In {Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.DataInicio_DataTermo, New Object() {}),
                                              Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComboGenerica, New Object() {config_PorTurma}),
                                              Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComboGenerica, New Object() {config_Horas})}
                                 Select opt).ToList


        PrePrint.Open(AddressOf Imprime,
                      config_listOpcoes.ToArray)
    End Sub

    Private Sub Imprime(param As PrePrintDTO)
        Dim helper = SessionHelper.GetFromSession

        ' DirectCast expects the selected item to be the same tuple type placed in Dados. Only its
        ' Item1 flag is passed on.
        Dim comTurma = DirectCast(param.SelectedItemComboGenerica(Me.NomeReduzidoRelatorio & "_Turma"), Tuple(Of Boolean, String))
        Dim valoresEmHoras = DirectCast(param.SelectedItemComboGenerica(Me.NomeReduzidoRelatorio & "_Horas"), Tuple(Of Boolean, String))
        ' Passes only the calendar dates, with the time part set to midnight.
        Print(param.DataInicio.Date, param.DataTermo.Date,
              comTurma.Item1,
              valoresEmHoras.Item1)
    End Sub
    Private Sub Print(dataInicio As Date, dataTermo As Date, incluiTurmas As Boolean, valoresEmHoras As Boolean)

        ' Bundles the four values into one object, which the work lambda captures.
        Dim param As New Dados With {
                .dataInicio = dataInicio,
                .dataTermo = dataTermo,
                .incluiTurmas = incluiTurmas,
                .valoresEmHoras = valoresEmHoras
               }

        Dim asyncTask = New ASyncTask(300, "", Nothing)
        asyncTask.Run(Sub() GenerateReport(param),
                      Sub() DoFinalWork())
    End Sub

    ''' <summary>
    ''' Shows the wait cursor only while the generator runs.
    ''' </summary>
    Private Sub GenerateReport(_dados As Dados)
        'handle busy state
        Me.Cursor = Cursors.WaitCursor
        'do work
        Dim i As New InovarServices.EnsinoBasico.Impressao.EB204
        ' The generator's output goes through AddContent rather than AddPage, and DoFinalWork
        ' later publishes it.
        AddContent(i.Print(_dados.dataInicio,
                           _dados.dataTermo,
                           _dados.incluiTurmas,
                           _dados.valoresEmHoras))
        'handle idle state
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub DoFinalWork()
        ' Always publishes as xlsx with the matching extension; this dialog offers no format
        ' choice.
        _pdf = Publish(_send, DownloadContentType.xlsx, ".xlsx")
    End Sub

    ''' <summary>
    ''' Carries the dialog choices into the background work step.
    ''' </summary>
    Private Class Dados
        Public Property dataInicio As Date
        Public Property dataTermo As Date
        Public Property incluiTurmas As Boolean
        Public Property valoresEmHoras As Boolean
    End Class
End Class
