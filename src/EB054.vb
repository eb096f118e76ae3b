' Report button that prints the summaries ("Sumários de Cargos") of each selected teacher. A click
' publishes a message and makes sure at least one teacher is selected in the session. It then
' opens a pre-print options dialog. The chosen options start a task that builds one report page
' per selected teacher, using the absences variant when that switch is on. DoFinalWork then
' publishes the accumulated pages. The _send flag set through Print(send) is carried to that final
' publish step.
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Shared
Imports Relatorios.Alunos
Imports i9.endpoint.DTO
Imports InovarMais.Core.Extensions

Public Class EB054
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Auto-implemented, so its backing field _pdf is what DoFinalWork fills with the result of
    ''' PublishWithFileName.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Derived from ButtonText through PrintHelper, and passed as the file name when publishing.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Defaults to True so a plain button click publishes; Print(send) overrides it, and the value
    ''' stays for later clicks because nothing resets it.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Entry point for IAmReportButton callers: stores the flag first, then runs the same flow as a
    ''' click.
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

    ''' <summary>
    ''' Builds a fresh map on each read with every ReportDataNeeded value False, then marks only
    ''' Professor True; with values Professor, Disciplina and GrupoApoio the result is Professor
    ''' True, Disciplina False, GrupoApoio False.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim n As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each en In [Enum].GetValues(GetType(ReportDataNeeded))
                n(CType(en, ReportDataNeeded)) = False
            Next

            n(ReportDataNeeded.Professor) = True

            Return n
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB054")
        ButtonToolTip = "Sumários de Cargos"
        ' Routes the button click to the parameterless Print.
        SetActionToPrintClick(AddressOf Print)
    End Sub

#Region ""

    ''' <summary>
    ''' Click handler: the teacher selection is checked before the options dialog opens, so the
    ''' dialog only appears when there is someone to print for.
    ''' </summary>
    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))

        Dim mySession = SessionHelper.GetFromSession

        ' é escola e esta logado como PROFESSOR e queremos apenas vê-lo a ele
        If mySession.Report.FK_Professor > 0 Then
            ' Key-indexed assignment, so a teacher already in the collection is not added a second
            ' time; the empty value is not used by this class.
            mySession.Report.Professores(mySession.Report.FK_Professor) = ""
        End If
        ' An empty selection ends the flow with a warning, and nothing is generated or published.
        If mySession.Report.Professores.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouODocente)
            Exit Sub
        End If

        ' The dialog hands the chosen options to the Print overload taking a PrePrintDTO; it asks
        ' for date range, cargo, time/hours, the absences switch and PDF/Excel format.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.Cargo, PrePrint.Opcao.Tempo_Horas, PrePrint.Opcao.ComFaltasAtividadesNaoLetivas, PrePrint.Opcao.PDF_Excel)
    End Sub

    Private Sub Print(prePrint As PrePrintDTO)
        Dim d As New DTOReport With {
            .PrePrintConfis = prePrint
        }

        Dim t As New ASyncTask

        ' The absences switch picks the page generator; both pair with DoFinalWork and the same
        ' DTOReport, so pages from either are published together.
        If d.PrePrintConfis.ComFaltasAtividadesNaoLetivas Then
            t.Run(AddressOf GenerateReportsFaltas, d, AddressOf DoFinalWork, d)
        Else
            t.Run(AddressOf GenerateReports, d, AddressOf DoFinalWork, d)
        End If
    End Sub

    ''' <summary>
    ''' One GeneratePage call per selected teacher key; a teacher whose query returns no rows adds
    ''' no page.
    ''' </summary>
    Private Sub GenerateReports(data As DTOReport)
        For Each pkProfessor In data.MySession.Report.Professores.Keys
            GeneratePage(pkProfessor, data)
        Next
    End Sub

    Private Sub GenerateReportsFaltas(data As DTOReport)
        For Each pkProfessor In data.MySession.Report.Professores.Keys
            GeneratePageComFaltas(pkProfessor, data)
        Next
    End Sub

    ''' <summary>
    ''' Publishes the pages added through AddPage with this run's options and report name, honouring
    ''' _send, and keeps the result for the PDF property.
    ''' </summary>
    Private Sub DoFinalWork(data As DTOReport)
        _pdf = PublishWithFileName(_send, data.PrePrintConfis, NomeReduzidoRelatorio)
    End Sub

    ''' <summary>
    ''' Queries the service for one teacher using the cargo, date range and time setting from the
    ''' options. Each row is copied into a DTO_EB054, and a sorted report page is added only if rows
    ''' came back.
    ''' </summary>
    Private Sub GeneratePage(pkProfessor As Integer, data As DTOReport)
        Dim svc As New ImpressoesService

        Dim report As Relatorios.Alunos.EB054
        Dim mapa054_unificado_DTO As New List(Of DTO_EB054)
        Dim construtor As New Relatorios.Alunos.EB054.Construtor()

        ' The Using block disposes the returned table as soon as its rows are copied into DTOs.
        Using tabela = svc.ImprimirMapa054(pkProfessor, data.PrePrintConfis.PK_Cargo, data.PrePrintConfis.DataInicio, data.PrePrintConfis.DataTermo, data.PrePrintConfis.HoraInicioHoraTermo)
            For Each dtr As DataRow In tabela.Rows
                mapa054_unificado_DTO.Add(New DTO_EB054(dtr))
            Next
        End Using

        ' tem alguma coisa para imprimir
        If mapa054_unificado_DTO.Count <> 0 Then
            construtor.AnoLetivo = data.MySession.AnoLectivo.Texto

            report = New Relatorios.Alunos.EB054(construtor)

            ' Sorted by day, then summary number: rows (10/03, 5), (09/03, 7), (10/03, 2) print as
            ' 09/03 #7, 10/03 #2, 10/03 #5.
            For Each f In (From x In mapa054_unificado_DTO Order By x.Dia, x.NumSumario).ToList
                report.AddSource(New Relatorios.Alunos.EB054.Formula With {.Cargo = f.Cargo, .Data = f.Dia.To_ddmmyyyy_ZeroPadded(), .Docente = f.Docente, .NumSumario = f.NumSumario, .Tempo = f.Tempo, .TextoSumario = f.TextoSumario})
            Next

            report.SetToReport()

            AddPage(report, data.PrePrintConfis.Formato, False)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as GeneratePage, but builds an EB054Faltas report and also carries each row's
    ''' Faltas value onto the page.
    ''' </summary>
    Private Sub GeneratePageComFaltas(pkProfessor As Integer, data As DTOReport)
        Dim svc As New ImpressoesService

        Dim report As EB054Faltas
        Dim mapa054_unificado_DTO As New List(Of DTO_EB054)
        Dim construtor As New EB054Faltas.Construtor()

        Using tabela = svc.ImprimirMapa054(pkProfessor, data.PrePrintConfis.PK_Cargo, data.PrePrintConfis.DataInicio, data.PrePrintConfis.DataTermo, data.PrePrintConfis.HoraInicioHoraTermo)
            For Each dtr As DataRow In tabela.Rows
                mapa054_unificado_DTO.Add(New DTO_EB054(dtr))
            Next
        End Using

        ' tem alguma coisa para imprimir
        If mapa054_unificado_DTO.Count <> 0 Then
            construtor.AnoLetivo = data.MySession.AnoLectivo.Texto

            report = New EB054Faltas(construtor)

            For Each f In (From x In mapa054_unificado_DTO Order By x.Dia, x.NumSumario).ToList
                report.AddSource(New EB054Faltas.Formula With {.Cargo = f.Cargo, .Data = f.Dia.To_ddmmyyyy_ZeroPadded(), .Docente = f.Docente, .NumSumario = f.NumSumario, .Tempo = f.Tempo, .TextoSumario = f.TextoSumario, .Faltas = f.Faltas})
            Next

            report.SetToReport()

            AddPage(report, data.PrePrintConfis.Formato, False)
        End If
    End Sub

    ''' <summary>
    ''' Typed snapshot of one service row; every column is read in the constructor, so a table
    ''' lacking any of them fails there rather than later.
    ''' </summary>
    Private Class DTO_EB054
        Public Sub New(dtr As DataRow)
            _Cargo = CStr(dtr.Item("Cargo"))
            ' The date is turned into its zero-padded text and parsed back, and Dia holds that
            ' parsed value, which is what the day sort uses.
            _Dia = CDate(CDate(dtr.Item("Data")).To_yyyymmdd_ZeroPadded())
            _Docente = CStr(dtr.Item("Docente"))
            _NumSumario = CInt(dtr.Item("NumSumario"))
            _Tempo = CStr(dtr.Item("Tempo"))
            _TextoSumario = CStr(dtr.Item("TextoSumario"))
            _Faltas = CStr(dtr.Item("Faltas"))
        End Sub

        Private _Cargo As String
        Public ReadOnly Property Cargo As String
            Get
                Return _Cargo
            End Get
        End Property

        Private _Dia As Date
        Public ReadOnly Property Dia As Date
            Get
                Return _Dia
            End Get
        End Property

        Private _Docente As String
        Public ReadOnly Property Docente As String
            Get
                Return _Docente
            End Get
        End Property

        Private _NumSumario As Integer
        Public ReadOnly Property NumSumario As Integer
            Get
                Return _NumSumario
            End Get
        End Property

        Private _Tempo As String
        Public ReadOnly Property Tempo As String
            Get
                Return _Tempo
            End Get
        End Property

        Private _TextoSumario As String
        Public ReadOnly Property TextoSumario As String
            Get
                Return _TextoSumario
            End Get
        End Property

        Private _Faltas As String
        Public Property Faltas As String
            Get
                Return _Faltas
            End Get
            Set(value As String)
                _Faltas = value
            End Set
        End Property
    End Class

#End Region

End Class
