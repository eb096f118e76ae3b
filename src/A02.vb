' Produces the planned-versus-given lessons report for one or more classes, as PDF or Word. Print
' stores the session and application helpers and the configuration flags, then opens PrePrint with
' Imprime as its callback. For several classes, Imprime runs GeneratePDF on an ASyncTask with
' PublishPDF as its completion step; for one class it renders and publishes inline. ImprimeReport
' fills a Crystal report per class and returns its exported stream, or Nothing when it skips the
' class. PublishPDF merges the PDFs or zips the Word files, then either sends a download or
' publishes a message on the bus.
#Region " Imports "

Imports System.Data
Imports System.IO
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico
Imports InovarServices.Semestres
Imports InovarMais.Core.Extensions
Imports System.Linq
Imports InovarServices.GLOBAL_

#End Region

Public Class A02
    Inherits ButtonReport
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Set on each Print from the school's semester setting and the per-discipline first-cycle
    ''' configuration; ImprimeReport reads both.
    ''' </summary>
    Private _usaSemestres As Boolean
    Private _pdaPorDisciplina As Boolean
    ''' <summary>
    ''' Set by ImprimeReport when it skips a first-cycle class, so PublishPDF can warn; Print clears
    ''' it for every new run.
    ''' </summary>
    Private _naoImprimiuParaTurmas1Ciclo As Boolean = False
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "A02")
        ButtonToolTip = "Relação de Aulas Previstas e Dadas"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property


    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.PRI, NivelEnsino.SEG, NivelEnsino.TER, NivelEnsino.SEC}
        End Get
    End Property


    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim retval As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                retval(item) = False
            Next

            retval(ReportDataNeeded.Turma) = True
            retval(ReportDataNeeded.Turmas) = True

            Return retval
        End Get
    End Property

    ''' <summary>
    ''' State shared by Print, Imprime, GeneratePDF and PublishPDF; Print must run first so that
    ''' mysession and myapp are set.
    ''' </summary>
    Private mysession As SessionHelper
    Private myapp As ApplicationHelper
    Private myListPDF As List(Of Stream)
    Private myData As PrePrintDTO

    Private Sub Print()
        mysession = SessionHelper.GetFromSession
        myapp = ApplicationHelper.GetFromApplication

        If mysession.Report.FK_Turma = 0 AndAlso mysession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        _usaSemestres = EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(mysession.AnoLectivo.Inteiro)
        _pdaPorDisciplina = ApplicationHelper.GetFromApplication.Config.PDAPorDisciplinaPriCiclo

        _naoImprimiuParaTurmas1Ciclo = False

        ' Offers Momentos when the school uses semesters and Periodo otherwise, plus the PDF/DOC
        ' format choice.
        PrePrint.Open(AddressOf Imprime, {If(_usaSemestres, PrePrint.Opcao.Momentos, PrePrint.Opcao.Periodo), PrePrint.Opcao.PDF_DOC})
    End Sub
    Private Sub Imprime(data As PrePrintDTO)
        Me.Cursor = Cursors.WaitCursor

        myListPDF = New List(Of Stream)
        myData = data

        ' Several classes are rendered on an ASyncTask, with PublishPDF as the step that follows;
        ' a single class is rendered and published right here.
        If mysession.Report.Turmas.Count > 0 Then
            Dim asyncB As New ASyncTask("")
            asyncB.Run(AddressOf GeneratePDF, AddressOf PublishPDF)
        Else
            myListPDF.Add(ImprimeReport(mysession.Report.FK_Turma, data.Periodo, data.Momento, data.Formato))

            PublishPDF()
        End If

        Me.Cursor = Cursors.Default
    End Sub
    Private Sub GeneratePDF()
        For Each t In mysession.Report.Turmas
            myListPDF.Add(ImprimeReport(t.Key, myData.Periodo, myData.Momento, myData.Formato))
        Next
    End Sub
    Private Sub PublishPDF()
        ' Drops the Nothing entries that ImprimeReport returns for skipped first-cycle classes or
        ' for formats other than PDF and DOC.
        myListPDF.RemoveAll(Function(item) item Is Nothing)

        If _naoImprimiuParaTurmas1Ciclo Then
            MyMsg.W("A configuração de PDA (global) impede a produção do relatório solicitado para as turmas de 1.º Ciclo.")
            ' When every class was skipped for the PDA setting, only that warning is shown, not
            ' the generic no-records warning as well.
            If Not myListPDF.Any Then
                _pdf = Nothing
                Return
            End If
        End If

        If Not myListPDF.Any Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            _pdf = Nothing
            Return
        End If

        Me.Cursor = Cursors.WaitCursor
        ' PDF streams are merged into one document; any other format is zipped as .doc entries
        ' into one archive.
        If myData.Formato = DownloadContentType.PDF Then
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, myListPDF, False)
        Else
            'Compress the streams to byte array to send in one file 
            _pdf = Zip.CompressStreamsToByteArray(myListPDF, ".doc")
        End If

        ' _send chooses between a browser download and a bus message carrying the bytes for a
        ' preview.
        If _send Then
            'Send the file to donwload in User Browser
            SendFile(_pdf, String.Concat(NomeReduzidoRelatorio, myData.Extensao), myData.Formato)
        Else
            'Send to Browser in thumb
            Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, _pdf, Me.NomeReduzidoRelatorio, myData.Extensao, myData.Formato))
        End If

        myListPDF.Clean()
        Me.Cursor = Cursors.Default
    End Sub

    Private Function ImprimeReport(pkTurma As Integer, periodo As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, tipo As DownloadContentType) As Stream
        Dim reportStream As Stream = Nothing
        Dim objTurma As New Turma(pkTurma)
        Dim anoEscolar As New NomeAnoEscolar(objTurma.Fk_Ano)

        Dim validaNivelEnsino = (New TurmaServiceNovoLayout).VerificaNivel(anoEscolar.Fk_NivelEnsino)
        ' With the global PDA setting, first-cycle classes get no report; the flag records this
        ' and Nothing is returned.
        If Not _pdaPorDisciplina AndAlso validaNivelEnsino(NivelEnsino.PRI) Then
            _naoImprimiuParaTurmas1Ciclo = True
            Return reportStream
        End If

        Dim dtd As New Professor(objTurma.Fk_ProfessorDirectorTurma)

        'Dados de entrada da impressão/relatório
        Dim nomeCurso = (New CurriculosService).DaNomeCursoDaTurma(objTurma.Pk_Turma)
        Dim myPeriodoTextual = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(momento, periodo)
        Dim dt As DataTable

        ' Semester data from AO2.GetDados is used only when the school uses semesters and a moment
        ' was chosen; otherwise the period-based ImprimeMapaA02 is used.
        If _usaSemestres AndAlso momento IsNot Nothing Then
            dt = AO2.GetDados(mysession.AnoLectivo.Inteiro, pkTurma, momento)
        Else
            dt = (New ImpressoesService).ImprimeMapaA02(mysession.AnoLectivo.Inteiro, pkTurma, periodo)
        End If

        Dim myDto As New DTOReport(myapp, mysession)
        'Report 
        Using report As New A02_RelacaoAulasPrevistasDadas
            ' Subreports(0) receives the header and Subreports(1) the footer.
            myDto.FillHeader(report.Subreports(0))

            ' The Basico formula is true for every level except secondary.
            report.DataDefinition.FormulaFields("Basico").Text = Not validaNivelEnsino(NivelEnsino.SEC)
            report.DataDefinition.FormulaFields("AnoLectivo").Text = mysession.AnoLectivo.Texto.ToCrystal(True)
            report.DataDefinition.FormulaFields("Periodo").Text = myPeriodoTextual.ToCrystal(True)
            report.DataDefinition.FormulaFields("Ano").Text = anoEscolar.Designacao.ToCrystal(True)
            report.DataDefinition.FormulaFields("NomeTurma").Text = objTurma.Designacao.ToCrystal(True)
            report.DataDefinition.FormulaFields("Escola").Text = myDto.MyApp.Escola.Nome.ToCrystal(True)
            report.DataDefinition.FormulaFields("Curso").Text = nomeCurso.ToCrystal(True)
            report.DataDefinition.FormulaFields("DTNome").Text = dtd.Nome.ToCrystal(True)

            report.Database.Tables(0).SetDataSource(dt)

            myDto.FillFooter(report.Subreports(1), Me.NomeReduzidoRelatorio)

            ' Only PDF and DOC are exported; any other type leaves reportStream as Nothing.
            If tipo = DownloadContentType.PDF Then
                reportStream = report.ExportToStream(ExportFormatType.PortableDocFormat)
            ElseIf tipo = DownloadContentType.DOC Then
                reportStream = report.ExportToStream(ExportFormatType.WordForWindows)
            End If

            report.Close()
        End Using

        Return reportStream
    End Function

End Class
