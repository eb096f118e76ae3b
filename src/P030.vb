' Produces behaviour records per student, as PDF or Excel, over a date range the user picks. Print
' opens a dialog bounded by the school year, and ImprimeMapa030 is the callback. When the report
' session holds several classes, the callback makes one report per class. Otherwise it makes one
' report for the chosen enrolments of the single class. Each report comes from the Shared
' GerarMapa_P030, which receives every value as a parameter and returns Nothing when there are no
' rows. The callback then delivers one file, a zip of spreadsheets, or a merged PDF, either by
' download or on the bus depending on _send.
Imports EnsinoBasico.Reporting
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarServices.CrystalReportsExtensions

Public Class P030
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
#Region "Campos Privados"

    ''' <summary>
    ''' Read by ImprimeMapa030 to choose between SendFile and a bus message.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()


    Private ServicoImpressoes As New ImpressoesService
    Private ServicoCurso As New CursoService
    Private ServicoTurma As New TurmaService()
    ''' <summary>
    ''' Refreshed from the configuration at the start of each ImprimeMapa030 run, then used to
    ''' format class names.
    ''' </summary>
    Private _AnoCurricular123 As Boolean = False

#End Region

#Region "Construtor"

    Sub New(nomeMenu As String)

        'Identificação do Botão
        Me.NomeOriginalBotao = "P030"
        Dim servicoEscola = New EscolaService()
        ' The toolbar caption comes from the school service, which is given the menu name and the
        ' button code.
        Me.ButtonText = servicoEscola.DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, NomeOriginalBotao) 'Nome a aparecer na Toolbar
        Me.ButtonToolTip = "Registo de Comportamentos por Aluno" 'Título de quando corres o mouse por cima

        Me.SetActionToPrintClick(AddressOf Print)

    End Sub

#End Region

#Region "Propriedades de IAmReportButton"

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public Overridable ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other flags, Turma and Turmas are requested, because Print and ImprimeMapa030
    ''' read Report.FK_Turma and Report.Turmas from the session.
    ''' </summary>
    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each menu In [Enum].GetValues(GetType(ReportDataNeeded))
                res.Item(menu) = False
            Next menu
            res.Item(ReportDataNeeded.Turma) = True
            res.Item(ReportDataNeeded.Turmas) = True
            Return res
        End Get
    End Property


#End Region


#Region "Impressão"
    ''' <summary>
    ''' Stores the delivery choice before opening the dialog, and the callback reads it later.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private Sub Print()

        ' The bounds span 1 September of the school year to 31 August of the next. For example,
        ' 2023 gives 01-09-2023 to 31-08-2024, because + is evaluated before &.
        Dim form As New JEscolherDadosP030 With {
            .Data_Minima = Utils.CDateMinha("01-09-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro),
            .Data_Maxima = Utils.CDateMinha("31-08-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1)
            }
        ' The last argument is True only when exactly one class is selected.
        form.PopulateForm(Date.Now, SessionHelper.GetFromSession.Report.FK_Turma, SessionHelper.GetFromSession.Report.Turmas.Count = 1)
        ' The dialog calls ImprimeMapa030 with the chosen dates, enrolments and format.
        form.PodeImprimir = AddressOf ImprimeMapa030
        form.ShowDialog()

    End Sub

    ''' <summary>
    ''' ListaPKMatriculas is used only when a single class is selected. For several classes, each
    ''' class is reported in full.
    ''' </summary>
    Private Sub ImprimeMapa030(DataDe As Date, DataAte As Date, ListaPKMatriculas As List(Of Integer), ImpExcel As Boolean)
        'O mapa não pode aparecer distinto em TEIP e sem TEIP (documento interno da secretaria)

        Cursor = Cursors.WaitCursor

        Dim sessaoHelper = SessionHelper.GetFromSession()
        Dim application = ApplicationHelper.GetFromApplication()

        Dim litem As List(Of IO.Stream) = New List(Of IO.Stream)

        _AnoCurricular123 = application.Config_profissional.AnoCurricular123

        ' With several classes, each class key gets its own report, built from that class's name,
        ' course and course years.
        If sessaoHelper.Report.Turmas.Count > 1 Then
            For Each infoTurma In sessaoHelper.Report.Turmas.Keys
                Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(infoTurma, _AnoCurricular123)
                Dim Nome_Curso As String = ServicoCurso.DaNomeCursoPelaTurma(infoTurma)
                Dim AnoInicioFimCurso As String = ServicoTurma.DaAnoInicioFimCurso(infoTurma)

                ' With an empty enrolment list and the class id, the query covers the whole class.
                Dim objReport As IO.Stream = GerarMapa_P030(DataDe, DataAte, New List(Of Integer), infoTurma, NomeTurma, Nome_Curso, AnoInicioFimCurso,
                                                            sessaoHelper.AnoLectivoProfissional.AnoLectivoTexto, application.Escola_Profissional.NomeImpressao,
                                                            application.Escola_Profissional.LogotiposRelatoriosDataTable, application.Config_profissional.LicenciadoNosRelatorios,
                                                            application.Config_profissional.NomeEmpresaNosRelatorios, application.Config_profissional.MostraLicencaNosRelatorios, ImpExcel)

                ' A class with no records returns Nothing and is left out, so only classes with
                ' data reach the output.
                If objReport IsNot Nothing Then
                    litem.Add(objReport)
                End If

            Next
        Else
            Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(sessaoHelper.Report.FK_Turma, _AnoCurricular123)
            Dim Nome_Curso As String = ServicoCurso.DaNomeCursoPelaTurma(sessaoHelper.Report.FK_Turma)
            Dim AnoInicioFimCurso As String = ServicoTurma.DaAnoInicioFimCurso(sessaoHelper.Report.FK_Turma)

            ' With a single class, the id is passed as 0 together with the chosen enrolments. The
            ' names are resolved here from FK_Turma, because GerarMapa_P030 would otherwise look
            ' them up by the id it receives, which is 0.
            Dim objReport As IO.Stream = GerarMapa_P030(DataDe, DataAte, ListaPKMatriculas, 0, NomeTurma, Nome_Curso, AnoInicioFimCurso,
                                                        sessaoHelper.AnoLectivoProfissional.AnoLectivoTexto, application.Escola_Profissional.NomeImpressao,
                                                        application.Escola_Profissional.LogotiposRelatoriosDataTable, application.Config_profissional.LicenciadoNosRelatorios,
                                                        application.Config_profissional.NomeEmpresaNosRelatorios, application.Config_profissional.MostraLicencaNosRelatorios, ImpExcel)


            If objReport IsNot Nothing Then
                litem.Add(objReport)
            End If

        End If

        ' When no class produced a stream, the user is warned and nothing is sent or published.
        If litem.Count = 0 Then
            Cursor = Cursors.Default
            MyMsg.W("Não existem comportamentos para imprimir", "Impressões")
            Exit Sub
        ElseIf _send Then
            ' A single stream is sent as is, and its extension and content type follow the chosen
            ' format.
            If litem.Count = 1 Then
                If ImpExcel Then
                    SendFile(litem.Item(0), "Registo_Comportamentos_Por_Aluno.xls", DownloadContentType.Xls)
                Else
                    SendFile(litem.Item(0), "Registo_Comportamentos_Por_Aluno.pdf", DownloadContentType.Pdf)
                End If
            Else
                If ImpExcel Then
                    ' Several Excel streams become one zip. Several PDF streams are merged into
                    ' one PDF.
                    SendFile(Zip.CompressStreamsToByteArray(litem, ".xls"), "Registo_Comportamentos_Por_Aluno.zip", DownloadContentType.Zip)
                Else
                    SendFile(Utils.JuntarVariosPDFsNumSo(Me, litem, False), "Registo_Comportamentos_Por_Aluno.pdf", DownloadContentType.Pdf)
                End If
            End If
        Else
            If litem.Count = 1 Then
                If ImpExcel Then
                    ' The bus message carries a byte array, so the single stream is read into
                    ' bytes first.
                    Bus.Publish(Of EnsinoBasico.Msg.ImprimeRelatorio)(New EnsinoBasico.Msg.ImprimeRelatorio(Me.SessionId, litem.Item(0).ToByteArray(8192), "Registo_Comportamentos_Por_Aluno",
                                                                                                       ".xls", DownloadContentType.Xls))
                Else
                    Bus.Publish(Of EnsinoBasico.Msg.ImprimeRelatorio)(New EnsinoBasico.Msg.ImprimeRelatorio(Me.SessionId, litem.Item(0).ToByteArray(8192), "Registo_Comportamentos_Por_Aluno",
                                                                                                            ".pdf", DownloadContentType.Pdf))
                End If
            Else
                If ImpExcel Then
                    ' The multi-file cases publish the zip or merged PDF bytes, as in the download
                    ' branch.
                    Bus.Publish(Of EnsinoBasico.Msg.ImprimeRelatorio)(New EnsinoBasico.Msg.ImprimeRelatorio(Me.SessionId, Zip.CompressStreamsToByteArray(litem, ".xls"),
                                                                                                       "Registo_Comportamentos_Por_Aluno", ".zip", DownloadContentType.Zip)
                                                                                                       )
                Else
                    Bus.Publish(Of EnsinoBasico.Msg.ImprimeRelatorio)(New EnsinoBasico.Msg.ImprimeRelatorio(Me.SessionId, Utils.JuntarVariosPDFsNumSo(Me, litem, False),
                                                                                                            "Registo_Comportamentos_Por_Aluno", ".pdf", DownloadContentType.Pdf)
                                                                                                            )
                End If
            End If
        End If
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Shared, with its own service instances and no instance state, so it can be called without a
    ''' button. It returns Nothing when the query has no rows. Otherwise it returns the exported
    ''' stream in Excel or PDF format, and the caller keeps that stream.
    ''' </summary>
    Public Shared Function GerarMapa_P030(DataDe As Date, DataAte As Date, LIdsMatricula As List(Of Integer), IDTurma As Integer, NomeTurma As String, NomeCurso As String,
                                 AnoInicioFimCurso As String, AnoLectivoTexto As String, NomeEscolaImpressao As String, LogotiposRelatoriosDataTable As DataTable,
                                 LicenciadoNosRelatorios As String, NomeEmpresaNosRelatorios As String, MostraLicencaNosRelatorios As Boolean,
                                 ImpExcel As Boolean) As IO.Stream

        Dim res As IO.Stream = Nothing

        Dim ServicoImpressoes As New ImpressoesService
        Dim ServicoCurso As New CursoService
        Dim ServicoTurma As New TurmaService

        ' The end is moved to DataAte's day plus one day minus one second, so any time on day D
        ' becomes D at 23:59:59. The time of day on DataDe is dropped.
        Dim _dt As DataTable = ServicoImpressoes.ImprimirComportamentoAluno(LIdsMatricula, IDTurma, DataDe.Date, DateAdd(DateInterval.Second, -1, DateAdd(DateInterval.Day, 1, DataAte.Date)))

        ' Returns before creating the report, and callers treat Nothing as no data.
        If _dt.Rows.Count = 0 Then
            Return res
        End If

        ' The lookups by IDTurma happen only when the caller passes empty strings. The callers in
        ' this class always pass both values.
        If NomeCurso = "" Then
            NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)
        End If
        If AnoInicioFimCurso = "" Then
            AnoInicioFimCurso = ServicoTurma.DaAnoInicioFimCurso(IDTurma)
        End If

        ' Using disposes the report document once the export stream has been produced.
        Using rep As New P030_Registo_Comportamentos_Por_Aluno()

            rep.Database.Tables(0).SetDataSource(_dt)

            rep.Subreports.Item(0).Database.Tables(0).SetDataSource(LogotiposRelatoriosDataTable)
            rep.Subreports.Item(1).Database.Tables(0).SetDataSource(LogotiposRelatoriosDataTable)

            ' Text formulas are quoted so the report engine reads them as string literals.
            rep.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(NomeEscolaImpressao) & "'"
            rep.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            rep.Subreports.Item(0).DataDefinition.FormulaFields.Item("AnoInicioFim").Text = "'" & AnoInicioFimCurso & "'"

            rep.DataDefinition.FormulaFields.Item("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
            rep.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & AnoLectivoTexto & "'"

            rep.Subreports.Item(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P030'"
            rep.Subreports.Item(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(LicenciadoNosRelatorios) & "'"
            rep.Subreports.Item(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & NomeEmpresaNosRelatorios & "'"
            ' The boolean is written without quotes so the formula holds True or False.
            rep.Subreports.Item(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = "" & MostraLicencaNosRelatorios & ""

            ' Excel and PDF exports use the engine's format types directly, and the caller picks
            ' the file extension to match.
            If ImpExcel Then
                res = rep.ExportToStream(CrystalDecisions.Shared.ExportFormatType.Excel)
            Else
                res = rep.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
            End If
        End Using

        Return res

    End Function
#End Region


End Class
