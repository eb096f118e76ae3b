' Two report buttons for professional-course classes build a timetable of subjects as a PDF from
' the same data query. A click on either button opens a JEscolherDadosP105 dialog whose
' PodeImprimir callback is GeraMapa. GeraMapa reads the class from the session's report selection,
' asks ModuloService for per-subject timetable data, and stops with a warning when nothing comes
' back. P105A queues a separate report page per subject through AddPage and publishes them
' together, while P105B puts one row per subject into a single table and publishes one report. In
' both, the bytes returned by publishing are kept in _pdf for the PDF property.
Imports CrystalDecisions.CrystalReports.Engine
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices.EnsinoBasico.Profissional
Imports System.IO
Imports Telerik.Reporting

' ReSharper disable once CheckNamespace
''' <summary>
''' Builds the timetable with one page per subject, each listing that subject's modules, and sends
''' all pages out as a single PDF.
''' </summary>
Public Class P105A : Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton
    ''' <summary>
    ''' Read only when GeraMapa publishes and overwritten by Print(send); it starts True, so a click
    ''' made before any Print(send) call downloads.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Filled by GeraMapa with the result of PublishWithFileName; it stays Nothing until a report
    ''' has been generated, including when the data list is empty.
    ''' </summary>
    Dim _pdf As Byte()
    ''' <summary>
    ''' Indica se deve enviar para download (normal)
    ''' Ou guarda para publicar mais tarde (apenas certificação)
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The flag must be set before Print opens the dialog, because GeraMapa reads it only when
        ' the dialog's callback fires.
        _send = send
        Print()
    End Sub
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
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim needed As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every value of ReportDataNeeded is mapped to False, so callers are told this report
            ' needs no extra data gathered beforehand.
            For Each d As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needed(d) = False
            Next

            Return needed
        End Get

    End Property
    ''' <summary>
    ''' Limits the button to professional education.
    ''' </summary>
    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoProfissional}
        End Get
    End Property


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Dim ServicoImpressoes As New ImpressoesService()
    Dim ServicoCurso As New CursoService()
    Dim ServicoTurma As New TurmaService()
    ''' <summary>
    ''' The label comes from EscolaService, given the menu name and the fixed code P105a, and the
    ''' tooltip doubles as the long report name; clicks are routed to the parameterless Print.
    ''' </summary>
    Sub New(nomeMenu As String)
        NomeOriginalBotao = "P105a"
        ButtonText = (New EscolaService()).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P105a")
        ButtonToolTip = "Cronograma (Todas Disciplinas)"
        SetActionToPrintClick(AddressOf Print)

    End Sub

    ''' <summary>
    ''' Only shows the dialog; the report is built in GeraMapa when the dialog invokes PodeImprimir
    ''' with the user's MostraAulasCriar choice.
    ''' </summary>
    Private Sub Print()

        Dim f As New JEscolherDadosP105
        f.PopulateForm()
        f.PodeImprimir = AddressOf GeraMapa
        f.ShowDialog()

    End Sub
    Private Sub GeraMapa(MostraAulasCriar As Boolean)
        Dim s As SessionHelper = SessionHelper.GetFromSession()
        Dim h As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Dim lista As New List(Of DTOCronogramaDisciplina)
        Dim IdTurma As Integer = s.Report.FK_Turma
        ' Besides class and school, the query gets the full school year, the value from
        ' GetValorFormulaParaMinutosTempoLectivo, the first-term start as a short date string, the
        ' hours setting and a fixed False.
        lista = (New ModuloService).DaCronogramaDisciplinas(IdTurma,
                                                            h.Escola.ID,
                                                            s.AnoLectivoProfissional.AnoLectivoInteiro,
                                                            UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo(),
                                                            s.AnoLectivoProfissional.AnoLectivoInicio1Periodo.ToShortDateString(),
                                                            h.Config_profissional.SumariosPorHoraInicioFim,
                                                            False)


        ' An empty list ends here before the wait cursor is set, so no cursor reset is needed and
        ' _pdf keeps its previous value.
        If lista.Count = 0 Then
            MyMsg.W("Não existem dados", "Impressões")
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        Dim ListaStreams As New List(Of Stream)
        ' Course, course years and class name are fetched once outside the loop because every page
        ' belongs to the same class.
        Dim nomecurso As String = ServicoCurso.DaNomeCursoPelaTurma(IdTurma)
        Dim AnoInicioFim As String = ServicoTurma.DaAnoInicioFimCurso(IdTurma)
        Dim TurmaNome As String = ServicoTurma.DaNomeDaTurma(IdTurma, h.Config_profissional.AnoCurricular123)
        For Each cd In lista
            ' A fresh table per subject, so each page holds only that subject's modules.
            Dim dt = P105.DaDTBase()

            For Each cm In cd.Lista_Modulos
                ' The after-end column shows how many periods are still left beyond the module's
                ' end date, or -- when there are none; a module with 3 such periods shows 3.
                Dim aposFim As String = "--"
                If cm._TemMaisTemposAposDataFim Then

                    aposFim = CStr(cm._QuantosTemposFaltamAposDataFim)
                End If
                ' The last two columns are left empty here; P105B fills the matching positions
                ' with subject name and teachers.
                dt.Rows.Add(cm.Numero_Ordem,
                                    cm.Nome_Modulo,
                                    cm.Tempos_Curriculares,
                                    cm.Tempos_Leccionados,
                                    cm.Tempos_Faltam,
                                    cm.Data_Inicio,
                                    cm.Data_Conclusao,
                                    aposFim,
                                    "",
                            "")

            Next
            ' Marks the added rows as unchanged before the table is handed to the report.
            dt.AcceptChanges()

            Dim cons As New Relatorios.Profissional.P105.Construtor
            cons.NomeCurso = nomecurso
            cons.AnoInicioFim = AnoInicioFim
            cons.NomeTurma = TurmaNome
            cons.AnoLetivo = s.AnoLectivoProfissional.AnoLectivoTexto
            ' Line breaks in the teacher list are removed before FazTexto is applied.
            cons.Docente = UtilsProfissional.FazTexto(Replace(cd.Professores_Turma, vbCrLf, ""))
            cons.Disciplina = UtilsProfissional.FazTexto(cd.Nome_Disciplina)
            ' With SumariosPorHoraInicioFim the captions count hours, e.g. HORAS over DADAS;
            ' otherwise they count periods, e.g. TEMPOS over DADOS; vbCrLf splits each caption
            ' over two lines.
            If h.Config_profissional.SumariosPorHoraInicioFim Then
                cons.LegendaTemposCurriculares = "HORAS" & vbCrLf & "CURRICULARES"
                cons.LegendaTemposDados = "HORAS" & vbCrLf & "DADAS"
                cons.LegendaTemposFaltam = "HORAS" & vbCrLf & "FALTAM"
            Else
                cons.LegendaTemposCurriculares = "TEMPOS" & vbCrLf & "CURRICULARES"
                cons.LegendaTemposDados = "TEMPOS" & vbCrLf & "DADOS"
                cons.LegendaTemposFaltam = "TEMPOS" & vbCrLf & "FALTAM"
            End If
            cons.NomeMod = "Mod. P105a"

            ' MostraAulasCriar is passed straight through from the dialog to the report.
            Dim p As New Relatorios.Profissional.P105(cons, MostraAulasCriar)
            p.AddSource(dt)
            p.SetToReport()
            ' Each subject becomes its own page in the pending output; nothing is published until
            ' after the loop.
            AddPage(p, DownloadContentType.PDF)
        Next
        ' All queued pages are published as one PDF named from Cronograma, with _send choosing
        ' download or deferred publishing.
        _pdf = PublishWithFileName(_send, DownloadContentType.PDF, ".pdf", "Cronograma")
        Cursor = Cursors.Default
    End Sub

End Class
''' <summary>
''' Same dialog, data query and publishing as P105A, but all subjects go into one table, one row
''' each, rendered by a single P105_CronogramaDisciplinas report.
''' </summary>
Public Class P105B : Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton
    Private _send As Boolean = True

    Dim _pdf As Byte()
    ''' <summary>
    ''' Indica se deve enviar para download (normal)
    ''' Ou guarda para publicar mais tarde (apenas certificação)
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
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
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim needed As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each d As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needed(d) = False
            Next

            Return needed
        End Get

    End Property
    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoProfissional}
        End Get
    End Property


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Dim ServicoImpressoes As New ImpressoesService()
    Dim ServicoCurso As New CursoService()
    Dim ServicoTurma As New TurmaService()
    Sub New(nomeMenu As String)
        NomeOriginalBotao = "P105b"
        ButtonText = (New EscolaService()).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P105b")
        ButtonToolTip = "Cronograma (Apenas Disciplinas)"
        SetActionToPrintClick(AddressOf Print)

    End Sub

    Private Sub Print()

        Dim f As New JEscolherDadosP105
        f.PopulateForm()
        f.PodeImprimir = AddressOf GeraMapa
        f.ShowDialog()

    End Sub
    Private Sub GeraMapa(MostraAulasCriar As Boolean)
        Dim s As SessionHelper = SessionHelper.GetFromSession()
        Dim h As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Dim lista As New List(Of DTOCronogramaDisciplina)
        Dim IdTurma As Integer = s.Report.FK_Turma
        lista = (New ModuloService).DaCronogramaDisciplinas(IdTurma,
                                                            h.Escola.ID,
                                                            s.AnoLectivoProfissional.AnoLectivoInteiro,
                                                            UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo(),
                                                            s.AnoLectivoProfissional.AnoLectivoInicio1Periodo.ToShortDateString(),
                                                            h.Config_profissional.SumariosPorHoraInicioFim,
                                                            False)


        If lista.Count = 0 Then
            MyMsg.W("Não existem dados", "Impressões")
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor

        ' One table for the whole class, in contrast with the per-subject tables of P105A.
        Dim dt = P105.DaDTBase()
        For Each cd In lista
            Dim aposFim As String = "--"
            ' The after-end column takes the largest remaining-periods count among modules that
            ' run past their end date, rounded to two decimals; with modules at 2 and 4 it shows
            ' 4, and with none it stays --.
            If (From x In cd.Lista_Modulos Where x._TemMaisTemposAposDataFim).Count > 0 Then

                aposFim = CStr(Math.Round((Aggregate x In cd.Lista_Modulos Where x._TemMaisTemposAposDataFim Into Max(x._QuantosTemposFaltamAposDataFim)), 2))
            End If

            ' Teacher names are flattened and put in proper case; teachers fill the first column
            ' and subject name the second, and both repeat in the last two positions of the row.
            dt.Rows.Add(InovarProfissionalDAL.DAL.UtilService.ToProperCase(Replace(cd.Professores_Turma, vbCrLf, "")),
                        cd.Nome_Disciplina,
                        cd.Tempos_Curriculares,
                        cd.Tempos_Dados,
                        cd.Tempos_Faltam,
                        cd.Data_Inicio,
                        cd.Data_Fim,
                        aposFim,
                        cd.Nome_Disciplina,
                        InovarProfissionalDAL.DAL.UtilService.ToProperCase(Replace(cd.Professores_Turma, vbCrLf, ""))
                        )
            dt.AcceptChanges()
        Next

        ' Header data is fetched once, after the rows, since the single report covers the whole
        ' class.
        Dim cons As New Relatorios.Profissional.P105_CronogramaDisciplinas.Construtor
        cons.NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(IdTurma)
        cons.AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(IdTurma)
        cons.NomeTurma = ServicoTurma.DaNomeDaTurma(IdTurma, h.Config_profissional.AnoCurricular123)
        cons.AnoLetivo = s.AnoLectivoProfissional.AnoLectivoTexto
        If h.Config_profissional.SumariosPorHoraInicioFim Then
            cons.LegendaTemposCurriculares = "HORAS" & vbCrLf & "CURRICULARES"
            cons.LegendaTemposDados = "HORAS" & vbCrLf & "DADAS"
            cons.LegendaTemposFaltam = "HORAS" & vbCrLf & "FALTAM"
        Else
            cons.LegendaTemposCurriculares = "TEMPOS" & vbCrLf & "CURRICULARES"
            cons.LegendaTemposDados = "TEMPOS" & vbCrLf & "DADOS"
            cons.LegendaTemposFaltam = "TEMPOS" & vbCrLf & "FALTAM"
        End If
        cons.NomeMod = "Mod. P105b"

        Dim p As New Relatorios.Profissional.P105_CronogramaDisciplinas.Relatorio(cons, MostraAulasCriar)
        p.AddSource(dt)
        p.SetToReport()
        ' This overload takes the report itself, whereas P105A queues pages with AddPage before
        ' publishing.
        _pdf = PublishWithFileName(p, _send, DownloadContentType.PDF, ".pdf", "Cronograma")
        Cursor = Cursors.Default
    End Sub
End Class
