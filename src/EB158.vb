' Builds the monthly attendance map ("Mapa de Frequências do Mês") for one class or several
' classes as a PDF or DOC. Print() checks that a class is chosen in the session, then opens the
' PrePrint dialog. The dialog calls back Print(data), which publishes a click message, wraps the
' options in MyData and hands StartASyncPrint and StartUnionPagesToPrint to an ASyncTask.
' StartASyncPrint adds either the month report or the date-range report as pages.
' StartUnionPagesToPrint publishes those pages and stores the bytes in PDF, passing along the
' _send flag last set by Print(send).
Imports CrystalDecisions.CrystalReports.Engine
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao

Public Class EB158
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "Propriedades"

    ''' <summary>
    ''' Starts as True, so a print that never goes through Print(send) publishes with True; once
    ''' Print(send) sets it, the value stays for later prints.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Set to Nothing when no class is selected; otherwise filled by StartUnionPagesToPrint with
    ''' the result of PublishWithFileName.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF

#End Region 'Propriedades

#Region "Construtores"

    Public Sub New()
        ' NomeReduzidoRelatorio later passes this ButtonText through the same helper again.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB158")
        ButtonToolTip = "Mapa de Frequências do Mês"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#End Region 'Construtores

#Region "IAmReportButton"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' The flag is stored before delegating because StartUnionPagesToPrint reads _send only after
    ''' the dialog and the async work finish.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Pre_Escolar,
                    NivelEnsino.Primeiro_Ciclo,
                    NivelEnsino.Secundario_EFA,
                    NivelEnsino.CET,
                    NivelEnsino.Ensino_Recorrente,
                    NivelEnsino.NIVEL_4_CQEP,
                    NivelEnsino.NIVEL_5_CQEP,
                    NivelEnsino.Secundario_General_e_Tecnologico_3_Ciclo_Dupla_Certificacao,
                    NivelEnsino.Secundario_General_e_Tecnologico_3_Ciclo_EFA_Dupla_Certificacao,
                    NivelEnsino.Secundario_EFA_Dupla_Certificacao,
                    CType(50, NivelEnsino),
                    NivelEnsino.Prof_Tecnologico_Regime_Articulado_B}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every enum value gets a key set to False first, so callers can index any
            ' ReportDataNeeded; only Turma and Turmas are then switched on, matching the check in
            ' Print().
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each p In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(p) = False
            Next

            ret(ReportDataNeeded.Turma) = True
            ret(ReportDataNeeded.Turmas) = True

            Return ret
        End Get
    End Property

#End Region 'IAmReportButton

#Region "Private Methods"

    Private Sub Print()
        Dim ses As SessionHelper = SessionHelper.GetFromSession
        ' Either a single class or a class list is enough, for example FK_Turma = 0 with two
        ' Turmas passes. PDF is cleared only when both are empty, so no earlier result survives a
        ' refused print.
        If (ses.Report.FK_Turma = 0 AndAlso ses.Report.Turmas.Count = 0) Then
            _PDF = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' AddressOf Print resolves to the PrePrintDTO overload, which the dialog calls with the
        ' chosen format and either a month or a start/end date.
        PrePrint.Open(AddressOf Print,
                      PrePrint.Opcao.PDF_DOC,
                      PrePrint.Opcao.DataInicio_DataFim_Mes)
    End Sub

    Private Sub Print(data As PrePrintDTO)
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))

        Dim myDat As New MyData With {.Config = data}

        ' StartASyncPrint adds the pages and StartUnionPagesToPrint publishes them; both receive
        ' the same MyData.
        Dim asy As New ASyncTask
        asy.Run(AddressOf StartASyncPrint, myDat, AddressOf StartUnionPagesToPrint, myDat)
    End Sub

    Private Sub StartASyncPrint(data As MyData)
        ' The class list wins; the single FK_Turma is used only when the list is empty, e.g. no
        ' Turmas and FK_Turma = 12 gives {12}.
        Dim fkTurmas As List(Of Integer) = data.MySession.Report.Turmas.Select(Function(x) x.Key).ToList
        If (fkTurmas.Count = 0) Then fkTurmas.Add(data.MySession.Report.FK_Turma)

        ' Mes selects the per-month report driven by MesNumero; otherwise the report covers
        ' DataInicio to DataTermo.
        If (data.Config.Mes) Then
            Dim rep As New EB158MES
            AddPage(rep.Imprimir(New EB158MES.MyData With {.AnoLetivo = data.MySession.AnoLectivo.Inteiro,
                                                           .FK_Turmas = fkTurmas,
                                                           .Formato = data.Config.Formato,
                                                           .MesNumero = data.Config.MesNumero,
                                                           .NumPautaTurmaProcesso = data.MyApp.Config.NumPautaTurmaProcesso,
                                                           .OrdenarPautaAlfabeticamente = data.MyApp.Config.OrdenarPautaAlfabeticamente,
                                                           .IDRelatorio = Me.NomeReduzidoRelatorio}))
        Else
            Dim rep As New EB158DATAS
            AddPage(rep.Imprimir(New EB158DATAS.MyData With {.AnoLetivo = data.MySession.AnoLectivo.Inteiro,
                                                             .FK_Turmas = fkTurmas,
                                                             .Formato = data.Config.Formato,
                                                             .DataInicio = data.Config.DataInicio,
                                                             .DataTermo = data.Config.DataTermo,
                                                             .NumPautaTurmaProcesso = data.MyApp.Config.NumPautaTurmaProcesso,
                                                             .OrdenarPautaAlfabeticamente = data.MyApp.Config.OrdenarPautaAlfabeticamente,
                                                             .IDRelatorio = Me.NomeReduzidoRelatorio}))

        End If
    End Sub

    Private Sub StartUnionPagesToPrint(data As MyData)
        _PDF = PublishWithFileName(_send, data.Config.Formato, data.Config.Extensao, NomeReduzidoRelatorio, False)
    End Sub

#End Region 'Private Methods

#Region "My Classes"

    ''' <summary>
    ''' Adds the dialog options beside the session and application data (MySession, MyApp) that
    ''' DTOReport supplies.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

        Public Property Config As PrePrintDTO

    End Class

#End Region

End Class
