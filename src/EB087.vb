' Provides the print button for an annual report of hours attended by the students of one class,
' offered only for the CursoEFA level. A click checks that a class is chosen, switches to the wait
' cursor and calls ImprimeMapa. ImprimeMapa queries the service with the class and two
' configuration options, fills the month header from the school-year months table and publishes a
' PDF. The bytes returned by PublishWithFileName are kept in _pdf and exposed through the PDF
' property.
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.GLOBAL_
Public Class EB087 : Inherits ButtonTelerik : Implements IAmReportButton
    Dim _send As Boolean = True

    Dim _pdf As Byte()

    Sub New()
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB087")
        ButtonToolTip = "Relação de horas frequentadas pelos alunos - ANUAL"
        Me.SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Stores the send flag that ImprimeMapa later passes to PublishWithFileName, then runs the
    ''' normal click flow.
    ''' </summary>
    Public Sub [Print](ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.CursoEFA}
        End Get
    End Property

    ''' <summary>
    ''' Only Turma is required. Turmas stays False because this report prints a single class.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each name As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                data(name) = False
            Next
            data(ReportDataNeeded.Turma) = True
            Return data
        End Get
    End Property
    Private Sub Print()

        Dim sh = SessionHelper.GetFromSession

        ' With no class selected, the warning is shown and the cursor is never changed.
        If sh.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ImprimeMapa(sh.Report.FK_Turma)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub ImprimeMapa(ByVal pkTurma As Integer)
        Dim App = ApplicationHelper.GetFromApplication

        Dim tabela = New ImpressoesService().ImprimirMapa087(pkTurma, App.Config.NumPautaTurmaProcesso, App.Config.OrdenarPautaAlfabeticamente)
        ' With no rows, the warning is shown and _pdf keeps its previous value.
        If tabela.Rows.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If
        Dim svc_t = New InovarServices.EnsinoBasico.TurmaService()
        Dim nomeTurma As String = svc_t.DaNomeTurmaParaImpressao(pkTurma, True)
        Dim util = New InovarServices.GLOBAL_.UtilService()
        ' isCEF is set to True unconditionally, in line with the CursoEFA-only level list.
        Dim construtor = New Relatorios.Alunos.EB087.Construtor With {
                       .AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto,
                       .IDRelatorio = NomeReduzidoRelatorio,
                       .isCEF = True,
                        .Turma = nomeTurma
                       }
        Dim relatorio = New Relatorios.Alunos.EB087(construtor)

        Dim formulas = tabela.ToTypedList(Of Relatorios.Alunos.EB087.Formula)
        Dim dic = New Dictionary(Of String, Object)
        Dim cabecalho = New Relatorios.Alunos.EB087.CabecalhoMes
        ' Builds header values keyed by each month's short name. For example, a row with
        ' MesReduzido "out" stores its Mes under "out". The short name "set" is stored under
        ' "setm" instead.
        For Each row As DataRow In util.DaTabelaMesesLectivos().Rows
            If row("MesReduzido") = "set" Then
                dic("setm") = row("Mes")
            Else
                dic(row("MesReduzido")) = row("Mes")
            End If
        Next
        util.SetValuesOfDictionaryTo(Of Relatorios.Alunos.EB087.CabecalhoMes)(dic, cabecalho)
        relatorio.SetCabecalhoDaTabela(cabecalho)
        relatorio.AddSource(formulas)

        ' The format is fixed to PDF with a .pdf extension, because this flow offers no format
        ' choice.
        _pdf = PublishWithFileName(relatorio, Me._send, InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)
    End Sub

End Class
