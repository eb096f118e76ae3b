' Defines report buttons that each fill a Crystal Reports document from service data and then
' either send the file to the client or keep its bytes and publish them. The constructor binds a
' click to the parameterless Print, which publishes ClicouNumaImpressao and opens the PrePrint
' dialog. The dialog hands its chosen settings to a callback that builds the report. The interface
' method Print(send) sets _send before taking the same path, and every export step reads _send to
' decide between SendFile and keeping the bytes in _pdf. EB160 also writes an RGPD log of the
' teacher fields shown, and EB163a reuses EB163 by overriding its dialog options and data query.
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.EnsinoBasico
Imports ICSharpCode.SharpZipLib
Imports MembershipRolesProfiles.RGPD
Imports EnsinoBasico.Msg
Imports InovarServices.EnsinoBasico.Impressao


#Region " Relação de Docentes "

''' <summary>
''' Teacher list for the selected class, or one page per class when several classes are in the
''' session report, plus an RGPD log of the teachers printed.
''' </summary>
Public Class EB160
    Inherits ButtonReport
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' These three values are captured in Print() before the dialog opens and are read later by
    ''' SaveRGPDLog in the callback, so the log depends on Print() having run first.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    ''' <summary>
    ''' True by default, so a button click sends the file; Print(False) makes the export land in
    ''' _pdf instead.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the last exported bytes, or Nothing after Print() stops because no class is selected.
    ''' </summary>
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Wraps the dialog settings in a DTOReport so its FillHeader and FillFooter helpers can be
    ''' used with the same object.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport
        Public Property Config As PrePrintDTO
        Public Property FinalStream As List(Of Stream)

    End Class

    Public Sub New()
        ' ButtonText is built by the helper from "EB160", and NomeReduzidoRelatorio passes
        ' ButtonText through the same helper again.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB160")
        Me.ButtonToolTip = "Relação de Docentes"
        ' Como estou num UserControl que vai ser deserializado não posso criar controlos em tempo de execução, criar no request
        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

    ''' <summary>
    ''' The long name is simply the tooltip text.
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' _send is not reset afterwards, so later clicks keep using the value this call set.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value starts as False so the dictionary has an entry for each
            ' key; only Turma and Turmas are then switched on.
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(CType(val, ReportDataNeeded)) = False
            Next
            dict(ReportDataNeeded.Turma) = True
            dict(ReportDataNeeded.Turmas) = True
            Return dict
        End Get
    End Property

    Private Sub Print()
        Bus.Publish(New ClicouNumaImpressao(Me.SessionId))

        Dim mySession = SessionHelper.GetFromSession()

        ' An FK_Turma of 0 means no class is chosen; _pdf is cleared so a caller reading PDF after
        ' Print(False) gets Nothing rather than an earlier result.
        If mySession.Report.FK_Turma = 0 Then
            _pdf = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        ' The view name is the short name, a space, then the tooltip text, and it is stored in the
        ' RGPD log.
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"

        ' PDF_DOC limits the dialog to PDF or Word; the chosen settings come back to
        ' Print(PrePrintDTO).
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC)
    End Sub

    Private Sub Print(data As PrePrintDTO)
        Bus.Publish(New ClicouNumaImpressao(Me.SessionId))
        Dim d As New MyData() With {
                .Config = data
        }

        GenerateReport(d)
    End Sub

    Private Sub GenerateReport(data As MyData)
        ' The wait cursor is restored only at the end of this method.
        Me.Cursor = Cursors.WaitCursor
        Dim MySession = SessionHelper.GetFromSession()

        'RGPD
        Dim idsProfs As New List(Of Integer)
        ' When Turmas has keys, each key gets its own Imprime call and FK_Turma is ignored; for
        ' example, keys 5 and 8 produce two pages before Publish.
        If MySession.Report.Turmas.Count > 0 Then
            For Each t In MySession.Report.Turmas.Keys
                Dim ids = Imprime(data, t)

                If ids.Any Then
                    idsProfs.AddRange(ids)
                End If
            Next

        Else
            Dim ids = Imprime(data, MySession.Report.FK_Turma)

            If ids.Any Then
                idsProfs.AddRange(ids)
            End If
        End If

        'RGPD
        If idsProfs.Any Then
            SaveRGPDLog(idsProfs.Distinct.ToList())
        End If

        ' Runs after every class has been added with AddPage, and _pdf takes whatever Publish
        ' returns for the current _send value.
        _pdf = Publish(_send, data.Config, False)

        Me.Cursor = Cursors.Default
    End Sub

    Private Function Imprime(data As MyData, fkTurma As Integer) As List(Of Integer)
        ' The returned table carries an IdProfessor column next to the printed fields.
        Dim ds_Escola = New InovarServices.EnsinoBasico.Impressao.EB160().ListaProfessores(fkTurma)

        Dim idsProfs As New List(Of Integer)

        ' The ids must be read before the column is removed on the next line.
        idsProfs = ds_Escola.Distinct("IdProfessor")

        ' Removing the column keeps the ids out of the report data source.
        ds_Escola.Columns.Remove("IdProfessor")

        Using report = New EB160_RelacaoProfessores()

            ' Subreport 0 receives the header and subreport 1 the footer.
            data.FillHeader(report.Subreports(0))

            Dim turma As New InovarDal.DALENSINOBASICO.Turma(fkTurma)
            Dim director As New InovarDal.DALIDENT.Professor(turma.Fk_ProfessorDirectorTurma)
            report.SetFormula("Ano", New InovarServices.EnsinoBasico.TurmaService().DaNomeAnoTurma(turma.Pk_Turma))
            ' The school year prints as a span; for 2023, Mid("2024", 3, 2) gives "24", so the
            ' formula becomes "2023/24".
            report.SetFormula("AnoLectivo", turma.AnoLectivo & "/" & Mid((turma.AnoLectivo + 1).ToString(), 3, 2))
            report.SetFormula("DTNome", director.Nome)
            report.SetFormula("NomeTurma", turma.Designacao)
            report.SetFormula("Escola", ApplicationHelper.GetFromApplication().Escola.NomeImpressao)

            report.Database.Tables(0).SetDataSource(ds_Escola)
            data.FillFooter(report.Subreports(1), ButtonText)

            ' The page is added in the chosen format before Using disposes the report.
            AddPage(report, data.Config.Formato)
        End Using

        Return idsProfs
    End Function

    ''' <summary>
    ''' Guarda Log RGPD
    ''' </summary>
    Private Sub SaveRGPDLog(idsProfs As List(Of Integer))
        ' With no ids there is nothing to log, so no entry is written.
        If idsProfs Is Nothing OrElse Not idsProfs.Any Then Return

        ' The Email and Telefone field names are recorded as the sensitive data that was shown.
        Dim toSave = New List(Of String) From {
            NameOf(Dados_Sensiveis_Professores.Email),
            NameOf(Dados_Sensiveis_Professores.Telefone)
        }

        ' The log combines the IP, the view name, the entities resolved from the teacher ids, the
        ' fields, and the user entity captured in Print().
        Dim log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromDocentes(idsProfs), toSave, _entUtilizador)
        RGPD_Helper.SaveRGPDLog(log)
    End Sub
End Class

#End Region

#Region " Data de bloqueio de avaliações "

''' <summary>
''' Lock dates for the session's school year, offered as PDF, Word or Excel, with no class or report
''' data needed.
''' </summary>
Public Class EB161
    Inherits ButtonReport
    Implements IAmReportButton
    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Class MyData
        Inherits DTOReport
        Public Property Config As PrePrintDTO
        Public Property FinalStream As List(Of Stream)
    End Class

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB161")
        Me.ButtonToolTip = "Data de bloqueio de avaliações"
        ' Como estou num UserControl que vai ser deserializado não posso criar controlos em tempo de execução, criar no request
        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(CType(val, ReportDataNeeded)) = False
            Next
            ' Every entry stays False, so this report asks for no report data.
            Return dict
        End Get
    End Property

    Private Sub Print()
        Bus.Publish(New ClicouNumaImpressao(Me.SessionId))
        Dim mySession = SessionHelper.GetFromSession()
        ' PDF_DOC_Excel adds Excel to the dialog, and GenerateReport handles all three formats.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC_Excel)
    End Sub

    Private Sub Print(data As PrePrintDTO)
        Bus.Publish(New ClicouNumaImpressao(Me.SessionId))
        Dim d As New MyData() With {
                .Config = data
        }

        GenerateReport(d)
    End Sub

    Private Sub GenerateReport(data As MyData)
        Dim dsDatas = New InovarServices.EnsinoBasico.Impressao.EB161()

        Using report = New EB161_DatasReunioes()
            ' MySession and MyApp come from DTOReport; the data is keyed by the year's integer
            ' value, while the printed formula uses its text form.
            Dim ds_Escola = dsDatas.GetData(data.MySession.AnoLectivo.Inteiro)
            report.Database.Tables(0).SetDataSource(ds_Escola)

            report.Subreports(0).SetFormula("NomeEscola", data.MyApp.Escola.NomeImpressao)
            report.SetFormula("AnoLectivo", data.MySession.AnoLectivo.Texto)

            data.FillFooter(report.Subreports(1), ButtonText)

            ' When sending, the file goes straight to the client and _pdf is left unchanged.
            If (_send) Then
                If data.Config.Formato = DownloadContentType.PDF Then
                    SendFile(report.ExportToStream(ExportFormatType.PortableDocFormat).ToByteArray(), NomeReduzidoRelatorio & ".pdf", DownloadContentType.PDF)
                ElseIf data.Config.Formato = DownloadContentType.WORD Then
                    SendFile(report.ExportToStream(ExportFormatType.WordForWindows).ToByteArray(), NomeReduzidoRelatorio & ".doc", DownloadContentType.WORD)
                ElseIf data.Config.Formato = DownloadContentType.XLS Then
                    SendFile(report.ExportToStream(ExportFormatType.Excel).ToByteArray(), NomeReduzidoRelatorio & ".xls", DownloadContentType.XLS)
                End If
            Else
                ' If Formato is none of the three, ext stays empty and _pdf keeps its earlier
                ' value, which is still published.
                Dim ext As String = ""
                If data.Config.Formato = DownloadContentType.PDF Then
                    ext = ".pdf"
                    _pdf = report.ExportToStream(ExportFormatType.PortableDocFormat).ToByteArray()
                ElseIf data.Config.Formato = DownloadContentType.WORD Then
                    ext = ".doc"
                    _pdf = report.ExportToStream(ExportFormatType.WordForWindows).ToByteArray()
                ElseIf data.Config.Formato = DownloadContentType.XLS Then
                    ext = ".xls"
                    _pdf = report.ExportToStream(ExportFormatType.Excel).ToByteArray()
                End If
                Bus.Publish(New ImprimeRelatorio(Me.SessionId, _pdf, NomeReduzidoRelatorio, ext, data.Config.Formato))
            End If

            ' The report is closed explicitly before Using disposes it.
            report.Close()
        End Using

    End Sub

End Class

#End Region

#Region " EB162 - Proposta de avaliação "

''' <summary>
''' Assessment proposal for the session's class and curricular offer, offered as PDF or Word.
''' </summary>
Public Class EB162
    Inherits ButtonReport
    Implements IAmReportButton
    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Class MyData
        Inherits DTOReport
        Public Property Config As PrePrintDTO
        Public Property FinalStream As List(Of Stream)
    End Class

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB162")
        Me.ButtonToolTip = "Proposta de avaliação"
        ' Como estou num UserControl que vai ser deserializado não posso criar controlos em tempo de execução, criar no request

        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' The only button here that lists a teaching level, secondary education.
            Return {NivelEnsino.EnsinoSecundario}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(CType(val, ReportDataNeeded)) = False
            Next

            Return dict
        End Get
    End Property

    Private Sub Print()
        Bus.Publish(New ClicouNumaImpressao(Me.SessionId))
        Dim mySession = SessionHelper.GetFromSession()
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC)
    End Sub

    Private Sub Print(data As PrePrintDTO)
        Bus.Publish(New ClicouNumaImpressao(Me.SessionId))
        Dim d As New MyData() With {
                .Config = data
        }

        GenerateReport(d)
    End Sub

    Private Sub GenerateReport(data As MyData)
        Dim dsPropostas = New InovarServices.EnsinoBasico.Impressao.EB162()

        Using report = New EB162_PropostaAvaliacao()

            report.Subreports(0).SetFormula("NomeEscola", data.MyApp.Escola.NomeImpressao)

            ' The class comes from the session report's FK_Turma, and its Pk_Turma gives the
            ' printed year name.
            Dim turma = New InovarDal.DALENSINOBASICO.Turma(data.MySession.Report.FK_Turma)
            report.SetFormula("Ano", New InovarServices.EnsinoBasico.TurmaService().DaNomeAnoTurma(turma.Pk_Turma))
            report.SetFormula("AnoLectivo", data.MySession.AnoLectivo.Texto)
            report.SetFormula("Disciplina", data.MySession.Report.Reporting_Nome_Disciplina)

            ' The current term is printed alongside the school year text.
            report.SetFormula("Periodo", data.MySession.AnoLectivo.Periodo)
            report.SetFormula("Turma", turma.Designacao)

            ' Rows are loaded by the session's curricular offer, not by the class.
            report.Database.Tables(0).SetDataSource(dsPropostas.GetData(data.MySession.Report.FK_OfertaCurricular))

            data.FillFooter(report.Subreports(1), ButtonText)

            ' PDF or Word, the two formats offered. True sends the file to the client. False keeps the
            ' bytes in PDF and publishes them with ImprimeRelatorio for the caller to handle.
            Dim ext = If(data.Config.Formato = DownloadContentType.WORD, ".doc", ".pdf")
            ' Any Formato other than WORD exports as PDF, and _pdf is filled in both branches
            ' below.
            _pdf = report.ExportToStream(If(ext = ".doc", ExportFormatType.WordForWindows, ExportFormatType.PortableDocFormat)).ToByteArray()
            If (_send) Then
                SendFile(_pdf, NomeReduzidoRelatorio & ext, data.Config.Formato)
            Else
                Bus.Publish(New ImprimeRelatorio(Me.SessionId, _pdf, NomeReduzidoRelatorio, ext, data.Config.Formato))
            End If
            report.Close()
        End Using
    End Sub

End Class

#End Region

#Region " EB163 - Alunos não aprovados "

''' <summary>
''' Non-approved students of one chosen school for the session's school year; GetPrePrints and
''' GetData are the points EB163a overrides.
''' </summary>
Public Class EB163
    Inherits ButtonReport
    Implements IAmReportButton
    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB163")
        Me.ButtonToolTip = "Alunos não aprovados"
        ' Como estou num UserControl que vai ser deserializado não posso criar controlos em tempo de execução, criar no request
        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                Dim i = CType(val, ReportDataNeeded)
                dict(i) = False
            Next
            Return dict
        End Get
    End Property

    Private Sub Print()
        Bus.Publish(New ClicouNumaImpressao(Me.SessionId))
        ' GenerateReport is the dialog callback itself, with no MyData wrapper, and the options
        ' come from the overridable GetPrePrints.
        PrePrint.Open(AddressOf GenerateReport, GetPrePrints())
    End Sub

    Protected Overridable Function GetPrePrints() As PrePrint.Opcao()
        ' The Escola option lets the user pick the school whose key GetData reads as
        ' PK_EscolaAgrupamento.
        Return {PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.Escola}
    End Function

    Private Sub GenerateReport(data As PrePrintDTO)
        ' A plain DTOReport supplies the header and footer helpers here.
        Dim dto As New DTOReport()

        Using report = New EB163_AlunosNaoAprovados()

            dto.FillHeader(report.Subreports(0))
            Dim dsData = GetData(data)
            report.Database.Tables(0).SetDataSource(dsData)
            ' Unlike the other buttons, the footer gets NomeReduzidoRelatorio instead of
            ' ButtonText.
            dto.FillFooter(report.Subreports(1), NomeReduzidoRelatorio)

            ' This Publish overload takes the report itself and returns the bytes stored in PDF.
            _pdf = Publish(report, _send, data, False)
        End Using
    End Sub

    Protected Overridable Function GetData(data As PrePrintDTO) As DataTable
        Dim ds = New InovarServices.EnsinoBasico.Impressao.EB163()
        ' Filters by the school picked in the dialog and by the session year.
        Return ds.Listar(data.PK_EscolaAgrupamento, SessionHelper.GetFromSession().AnoLectivo.Inteiro)
    End Function

End Class

''' <summary>
''' Same report for every school, so no school choice is offered.
''' </summary>
Public Class EB163a
    Inherits EB163

    ''' <summary>
    ''' The base constructor runs first and binds the click; these lines only replace the button
    ''' text and tooltip.
    ''' </summary>
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB163a")
        ButtonToolTip = "Alunos não aprovados de todas as escolas"
    End Sub

    ''' <summary>
    ''' Without the Escola option the dialog offers only the format.
    ''' </summary>
    Protected Overrides Function GetPrePrints() As PrePrint.Opcao()
        Return {PrePrint.Opcao.PDF_DOC_Excel}
    End Function

    Protected Overrides Function GetData(data As PrePrintDTO) As DataTable
        Dim ds = New InovarServices.EnsinoBasico.Impressao.EB163()
        ' The dialog settings are not used here; every school of the session year is listed.
        Return ds.ListarTodos(SessionHelper.GetFromSession().AnoLectivo.Inteiro)
    End Function
End Class

#End Region
