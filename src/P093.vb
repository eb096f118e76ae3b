' Two report buttons produce the FCT attendance map ("Mapa de assiduidade FCT") as Crystal Reports
' exports. Clicking either button runs Print, which checks the class chosen in the session, works
' out the earliest and latest allowed dates and opens JEscolherDadosP093 with ImprimeMapa093 as
' its print action. In P093, ImprimeMapa093 calls GeraRelatorio once per class selected in the
' reports menu, or once for the session's class. It collects the resulting streams in _ListaPDF,
' then merges the PDFs or zips the spreadsheets before downloading or publishing them. P093a fills
' and sends a single report directly from ImprimeMapa093, using the class list that Print stored.
Imports Telerik.Reporting.Processing
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports Telerik.Reporting
Imports System.IO
Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL
Imports InovarMais.Core.Shared
Imports InovarServices.CrystalReportsExtensions

''' <summary>
''' Report button for the attendance map of one class or of every class picked in the reports menu;
''' the constructor flag fixes which mode it uses.
''' </summary>
Public Class P093
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' The button label is looked up through EscolaService from the menu name and the report name.
    ''' VeioDoMenuRelatorios is kept so that ImprimeMapa093 can choose between looping over
    ''' session.Report.Turmas and printing the single class.
    ''' </summary>
    Sub New(nomeMenu As String, VeioDoMenuRelatorios As Boolean, Optional NomeRelatorioAutilizar As String = "P093")

        MyBase.New()

        Me.NomeOriginalBotao = NomeRelatorioAutilizar

        MyBase.ButtonText = New DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeRelatorioAutilizar, NomeRelatorioAutilizar)

        MyBase.ButtonToolTip = "Mapa de assiduidade FCT"

        _VeioDoMenuRelatorios = VeioDoMenuRelatorios

        ' A click runs the parameterless Print with whatever _send currently holds. That is True
        ' until Print(False) is called.
        Me.SetActionToPrintClick(New System.Action(AddressOf Print))

    End Sub

    ''' <summary>
    ''' ImprimeMapa093 reads this to choose between a direct download (True) and a Bus message
    ''' (False); the value persists between calls.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Entry point through IAmReportButton: it stores the delivery mode and then runs the normal
    ''' print flow, which ends in the date dialog.
    ''' </summary>
    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private _pdf As Byte()

#Region "Serviços"

    Private ServicoTurma As New DAL.TurmaService

    Private ServicoCurso As New DAL.CursoService

    Private ServicoFCT As New DAL.FCTService

#End Region

#Region "IAmReport Implementation"

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Starts with every ReportDataNeeded value set to False so callers always find each key, then
    ''' marks that this report needs both the class and the class list.
    ''' </summary>
    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each te As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(te) = False
            Next

            dict(ReportDataNeeded.Turma) = True

            dict(ReportDataNeeded.Turmas) = True

            Return dict
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Class list for the single-class print, filled by Print from the base class and read by
    ''' ImprimeMapa093 when the button was not opened from the reports menu.
    ''' </summary>
    Private _LTurma As New List(Of Integer)

    Private Overloads Sub Print()

        Dim session = SessionHelper.GetFromSession

        ' Printing needs either a single class or at least one class in the list; with neither,
        ' nothing further runs.
        If session.Report.FK_Turma = 0 AndAlso session.Report.Turmas.Count = 0 Then
            MyMsg.W("Não indicou a Turma.", "Impressões")
            Exit Sub
        End If

        ' Fallback lower date is 1 September of the school year's first calendar year, so 2023
        ' gives 01-09-2023. It is replaced below when the school year's first period has a date.
        Dim data_minima As Date = Utils.CDateMinha("01-09-" & session.AnoLectivoProfissional.AnoLectivoInteiro)

        ' A single class takes precedence; otherwise the first key of the class list is the base,
        ' and the check above guarantees that key exists.
        Dim idTurmaBase As Integer = If(session.Report.FK_Turma <> 0, session.Report.FK_Turma, session.Report.Turmas.Keys.First())
        ' The first entry of this list is used to find the school year whose first period supplies
        ' the lower date.
        _LTurma = New DAL.TurmaService().DaLista3TurmasCurso(idTurmaBase, 1)

        Dim IDAno As Integer = New DAL.TurmaWebService().GetAnoLetivoTurma(_LTurma(0))
        ' Only period 1 is requested, so the first returned date becomes the start of the allowed
        ' range.
        Dim datas = New DAL.AnoLectivoService().DaDataMinimaMaximaPeriodos(New List(Of Integer)({1}), IDAno)

        If datas.Count > 0 Then
            data_minima = datas(0).Date
        End If

        Dim validaIntervaloDatas = True

        ' From 2019 onward the dialog is told not to validate the date interval; 2018 leaves
        ' validation on and 2019 turns it off.
        If session.AnoLectivoProfissional.AnoLectivoInteiro >= 2019 Then

            validaIntervaloDatas = False

        End If

        With New JEscolherDadosP093
            .Data_Minima = data_minima
            ' Upper date is 31 August of the following calendar year. Because + binds tighter than
            ' &, 2023 yields "31-08-2024".
            .Data_Maxima = Utils.CDateMinha("31-08-" & session.AnoLectivoProfissional.AnoLectivoInteiro + 1)
            .validaIntervaloDatas = validaIntervaloDatas
            ' The dialog receives ImprimeMapa093 as the action to run with the start date, end
            ' date, company flag, Excel flag and minimum-hours flag, in that order.
            .PodeImprimir = New System.Action(Of Date, Date, Boolean, Boolean, Boolean)(AddressOf ImprimeMapa093)
            .ShowDialog()
        End With

    End Sub

    Private Sub ImprimeMapa093(DataInicio As Date, DataFim As Date, ComEmpresa As Boolean, ImpExcel As Boolean, ValidarMinimoHoras As Boolean)

        Dim session = SessionHelper.GetFromSession
        Dim application = ApplicationHelper.GetFromApplication()

        ' The wait cursor is reset to Default both on the empty-result exit and at the normal end.
        Me.Cursor = Cursors.WaitCursor

        ' Disposed and cleared so that streams from an earlier print are not sent again.
        For Each s As Stream In _ListaPDF
            s.Dispose()
        Next
        _ListaPDF.Clear()

        ' From the reports menu, each selected class gets its own three-class list and its own
        ' report, with professor 0. Otherwise a single report uses the session's class, its
        ' professor and the list stored by Print.
        If _VeioDoMenuRelatorios Then

            For Each idTurma As Integer In session.Report.Turmas.Keys
                Dim _LForValues = New DAL.TurmaService().DaLista3TurmasCurso(idTurma, 1)
                GeraRelatorio(idTurma, 0, _LForValues, DataInicio, DataFim, ComEmpresa, session.AnoLectivoProfissional.AnoLectivoTexto, ImpExcel, ValidarMinimoHoras)
            Next

        Else

            GeraRelatorio(session.Report.FK_Turma, session.Report.FK_Professor, _LTurma, DataInicio, DataFim, ComEmpresa, session.AnoLectivoProfissional.AnoLectivoTexto, ImpExcel, ValidarMinimoHoras)

        End If

        ' GeraRelatorio adds a stream only for classes that have rows, so an empty list means no
        ' class had data in the chosen range.
        If _ListaPDF.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        ' Excel exports are zipped, each stream as an .xls entry, while PDF exports are joined
        ' into one document. _send picks either a direct download or a Bus message carrying the
        ' session id, base name and extension.
        If _send Then
            If ImpExcel Then
                MyBase.SendFile(Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"), "MapaAssiduidadeFCT.zip", DownloadContentType.Zip)
            Else
                MyBase.SendFile(Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "MapaAssiduidadeFCT.pdf", DownloadContentType.Pdf)
            End If
        Else
            If ImpExcel Then
                Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(MyBase.SessionId, Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"), "MapaAssiduidadeFCT", ".zip", DownloadContentType.Zip))
            Else
                Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(MyBase.SessionId, Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "MapaAssiduidadeFCT", ".pdf", DownloadContentType.Pdf))
            End If
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Guardar a lista completa de PDFs que este relatório gera para ser impressa todas no print final
    ''' </summary>
    Private _ListaPDF As New List(Of Stream)

    ''' <summary>
    ''' Set once by the constructor and read in ImprimeMapa093 to decide whether to run the
    ''' per-class loop.
    ''' </summary>
    Private _VeioDoMenuRelatorios As Boolean = False

    ''' <summary>
    ''' Builds one report for a class and appends its export stream to _ListaPDF, where the stream
    ''' stays open until the next print disposes it. A class with no rows adds nothing.
    ''' </summary>
    Private Sub GeraRelatorio(IDTurma As Integer, IDProfessor As Integer, LTurma As List(Of Integer), DataInicio As Date, DataFim As Date, ComEmpresa As Boolean, AnoLetivoTexto As String, ImpExcel As Boolean, ValidarMinimoHoras As Boolean)

        Dim application = ApplicationHelper.GetFromApplication()

        Dim NomeTurma = ServicoTurma.DaNomeDaTurma(IDTurma, application.Config_profissional.AnoCurricular123)

        ' The professor id is passed through to the query; the menu loop sends 0.
        Dim DataMapaFCT As DataTable = ServicoFCT.DaMapaAssiduidadeFCT(DataInicio, DataFim, LTurma, IDProfessor, ComEmpresa, ValidarMinimoHoras)

        If DataMapaFCT.Rows.Count = 0 Then
            Exit Sub
        End If

        Dim NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        Dim myReportDocument As New ReportDocument

        ' The company flag selects the P093b layout; otherwise the P093 layout is used.
        If ComEmpresa Then
            myReportDocument = New P093b_FCT_Assiduidade
        Else
            myReportDocument = New P093_FCT_Assiduidade
        End If

        ' Using disposes the chosen report after export, while the exported stream is kept
        ' separately in _ListaPDF.
        Using myReportDocument
            ' The main table gets the attendance rows, and both subreports get the school logos
            ' table.
            myReportDocument.Database.Tables(0).SetDataSource(DataMapaFCT)

            myReportDocument.Subreports(0).Database.Tables(0).SetDataSource(application.Escola_Profissional.LogotiposRelatoriosDataTable)
            myReportDocument.Subreports(1).Database.Tables(0).SetDataSource(application.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' Text values are wrapped in single quotes so the report reads each formula as a
            ' string literal.
            myReportDocument.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(application.Escola_Profissional.NomeImpressao) + "'"

            myReportDocument.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" + UtilsProfissional.FazTexto(NomeCurso) + "'"

            myReportDocument.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" + ServicoTurma.DaAnoInicioFimCurso(IDTurma) + "'"

            ' The range caption uses ToShortDateString, so the date format follows the current
            ' culture.
            myReportDocument.DataDefinition.FormulaFields("DataDeXaY").Text = "'De " & DataInicio.ToShortDateString() & " até " & DataFim.ToShortDateString() & "'"

            myReportDocument.DataDefinition.FormulaFields("AnoLectivo").Text = "'" + AnoLetivoTexto + "'"

            myReportDocument.DataDefinition.FormulaFields("NomeTurma").Text = "'" + UtilsProfissional.FazTexto(NomeTurma) + "'"

            myReportDocument.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P093'"

            myReportDocument.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" + UtilsProfissional.FazTexto(application.Config_profissional.LicenciadoNosRelatorios) + "'"

            myReportDocument.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" + (application.Config_profissional.NomeEmpresaNosRelatorios + "'")

            ' Left without quotes, so CStr supplies True or False as a boolean value rather than
            ' as text.
            myReportDocument.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = CStr(application.Config_profissional.MostraLicencaNosRelatorios)

            ' The format follows the Excel flag, and ImprimeMapa093 later zips or merges according
            ' to the same flag.
            If ImpExcel Then
                _ListaPDF.Add(myReportDocument.ExportToStream(ExportFormatType.Excel))
            Else
                _ListaPDF.Add(myReportDocument.ExportToStream(ExportFormatType.PortableDocFormat))
            End If

        End Using

    End Sub

#End Region

End Class

''' <summary>
''' Single-class variant: it needs the session's class, fills and sends the report inside
''' ImprimeMapa093 and never gathers several exports.
''' </summary>
Public Class P093a
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Sub New(nomeMenu As String, Optional NomeRelatorioAutilizar As String = "P093a")

        MyBase.New()

        Me.NomeOriginalBotao = NomeRelatorioAutilizar

        MyBase.ButtonText = New DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeRelatorioAutilizar, NomeRelatorioAutilizar)

        MyBase.ButtonToolTip = "Mapa de assiduidade FCT"

        Me.SetActionToPrintClick(New System.Action(AddressOf Print))

    End Sub

    Private _send As Boolean = True

    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private _pdf As Byte()

#Region "Serviços"

    Private ServicoTurma As New DAL.TurmaService

    Private ServicoCurso As New DAL.CursoService

    Private ServicoFCT As New DAL.FCTService

#End Region

#Region "IAmReport Implementation"

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded key is present, and all of them are False.
    ''' </summary>
    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each te As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(te) = False
            Next

            Return dict
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Class id, class name and three-class list are captured by Print and reused when the dialog
    ''' triggers ImprimeMapa093.
    ''' </summary>
    Private _IDTurma As Integer = 0
    Private _NomeTurma As String = ""
    Private _LTurmas As New List(Of Integer)

    Private Overloads Sub Print()

        _IDTurma = SessionHelper.GetFromSession.Report.FK_Turma
        ' Without a class in the session, nothing further runs; unlike P093, there is no fallback
        ' to the class list.
        If _IDTurma = 0 Then
            MyMsg.W("Não indicou a turma.", "Impressões")
            Exit Sub
        Else

            _NomeTurma = ServicoTurma.DaNomeDaTurma(_IDTurma, ApplicationHelper.GetFromApplication.Config_profissional.AnoCurricular123)

        End If

        ' Same date bounds as P093: 1 September by default, replaced by the first period's date
        ' when one is found, up to 31 August of the next year.
        Dim data_minima As Date = Utils.CDateMinha("01-09-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)

        _LTurmas = New DAL.TurmaService().DaLista3TurmasCurso(_IDTurma, 1)

        Dim IDAno As Integer = New DAL.TurmaWebService().GetAnoLetivoTurma(_LTurmas(0))
        Dim datas = New DAL.AnoLectivoService().DaDataMinimaMaximaPeriodos(New List(Of Integer)({1}), IDAno)

        If datas.Count > 0 Then
            data_minima = datas(0).Date
        End If

        Dim validaIntervaloDatas = True

        If SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro >= 2019 Then

            validaIntervaloDatas = False

        End If

        With New JEscolherDadosP093
            .Data_Minima = data_minima
            .Data_Maxima = Utils.CDateMinha("31-08-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1)
            .validaIntervaloDatas = validaIntervaloDatas
            .PodeImprimir = New System.Action(Of Date, Date, Boolean, Boolean, Boolean)(AddressOf ImprimeMapa093)
            .ShowDialog()
        End With

    End Sub

    Private Sub ImprimeMapa093(DataInicio As Date, DataFim As Date, ComEmpresa As Boolean, ImpExcel As Boolean, ValidarMinimoHoras As Boolean)

        Me.Cursor = Cursors.WaitCursor

        ' This query overload takes no professor id, unlike the one GeraRelatorio uses in P093.
        Dim DataMapaFCT As DataTable = ServicoFCT.DaMapaAssiduidadeFCT(DataInicio, DataFim, _LTurmas, ComEmpresa, ValidarMinimoHoras)

        If DataMapaFCT.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If

        Dim NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)

        Dim myReportDocument As New ReportDocument

        ' The company flag selects the P093b layout; otherwise the P093 layout is used.
        If ComEmpresa Then
            myReportDocument = New P093b_FCT_Assiduidade
        Else
            myReportDocument = New P093_FCT_Assiduidade
        End If

        Using myReportDocument
            myReportDocument.Database.Tables(0).SetDataSource(DataMapaFCT)

            myReportDocument.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)
            myReportDocument.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)

            myReportDocument.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao) + "'"

            myReportDocument.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" + UtilsProfissional.FazTexto(NomeCurso) + "'"

            myReportDocument.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" + ServicoTurma.DaAnoInicioFimCurso(_IDTurma) + "'"

            myReportDocument.DataDefinition.FormulaFields("DataDeXaY").Text = "'De " & DataInicio.ToShortDateString() & " até " & DataFim.ToShortDateString() & "'"

            ' The school-year caption is read from the session at the time of printing.
            myReportDocument.DataDefinition.FormulaFields("AnoLectivo").Text = "'" + SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto + "'"

            myReportDocument.DataDefinition.FormulaFields("NomeTurma").Text = "'" + UtilsProfissional.FazTexto(_NomeTurma) + "'"

            myReportDocument.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P093'"

            myReportDocument.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" + UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) + "'"

            myReportDocument.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" + (ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios + "'")
            myReportDocument.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = CStr(ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios)

            ' The export is sent straight out as a download whose name and type follow the chosen
            ' format, .xls or .pdf.
            If ImpExcel Then
                MyBase.SendFile(myReportDocument.ExportToStream(DownloadContentType.Xls.ToCrystalFormat), "MapaAssiduidadeFCT.xls", DownloadContentType.Xls)
            Else
                MyBase.SendFile(myReportDocument.ExportToStream(DownloadContentType.Pdf.ToCrystalFormat), "MapaAssiduidadeFCT.pdf", DownloadContentType.Pdf)
            End If

        End Using

        Me.Cursor = Cursors.Default

    End Sub

#End Region

End Class
