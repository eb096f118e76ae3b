' Prints a teacher's work-placement lesson summaries for the selected class as one Crystal Reports
' PDF. The parameterless Print requires both a class and a teacher in the session, then calls
' Imprime. Imprime fills the header and footer subreports and the teacher name, binds the rows and
' exports the PDF into _pdf. The PDF is then either sent as a download or published on the bus,
' depending on _send.
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico

Public Class CEF010
    Inherits ButtonReport
    Implements IAmReportButton

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "CEF010")
        ButtonToolTip = "Estágio em Contexto de Trabalho - Sumários"
        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub


    ''' <summary>
    ''' Defaults to a download; Print(send) can switch it to a bus message.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf() As Byte
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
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
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property


    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.ProfissionalOuTecnologico}
        End Get
    End Property


    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each dn In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(dn) = False
            Next
            ret(ReportDataNeeded.Turma) = True
            ' Unlike Turma and Professor, every other data kind is marked as not needed.
            ret(ReportDataNeeded.Professor) = True
            Return ret
        End Get
    End Property
    Private Sub Print()
        Dim s As SessionHelper = SessionHelper.GetFromSession
        If s.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' Checked after the class, so only one warning appears when both are missing.
        If s.Report.FK_Professor = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouODocente)
            Return
        End If

        Cursor = Cursors.WaitCursor
        Imprime(s.Report.FK_Turma, s.Report.FK_Professor)
        Cursor = Cursors.Default
    End Sub

    Private Sub Imprime(pkTurma As Integer, pkProfessor As Integer)
        Using dt As DataTable = New ImpressaoCEFService().GetMapaCEF010(pkTurma, pkProfessor)
            ' Empty data stops before any report is built, so _pdf keeps its previous value and
            ' nothing is sent.
            If dt.Rows.Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
                Return
            End If

            Dim dto As New DTOReport

            Using rpt As New CEF010_ECT_SumariosPorDocente

                ' Subreport 0 holds the header and subreport 1 the footer; both are filled before
                ' the export.
                dto.FillHeader(rpt.Subreports(0))

                rpt.DataDefinition.FormulaFields("Docente").Text = New ProfessorServiceNovoLayout().DaNomeProfessor(pkProfessor).ToCrystal(True)

                rpt.Database.Tables(0).SetDataSource(dt)

                dto.FillFooterCEF(rpt.Subreports(1), NomeReduzidoRelatorio)

                ' The data source and formula must be set before this export, because it renders
                ' the report at this point.
                _pdf = rpt.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat).ToByteArray(8192)

                rpt.Close()

            End Using

        End Using

        ' False publishes an ImprimeRelatorio message with the same bytes for this session instead
        ' of downloading them.
        If _send Then
            SendFile(_pdf, NomeReduzidoRelatorio & ".pdf", DownloadContentType.Pdf)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, ".pdf", DownloadContentType.Pdf))
        End If
    End Sub

End Class
