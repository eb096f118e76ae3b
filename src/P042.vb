' Builds a daily report of hours attended by students of vocational-education classes, one or more
' pages per class and month, as a merged PDF or as zipped Excel files. The button's click opens a
' date-and-options dialog bounded to the current school year. The dialog calls ImprimeMapa042 with
' the user's choices. That method copies configuration and options into fields, collects the class
' IDs, and starts a background task. GeraMapa and GeraReports then read those fields, query
' ImpressoesService month by month, and render each result through a Crystal report into
' _ListaPDF. MostrarPDFGerado runs when the task ends and either shows the stored error or
' delivers the collected streams, so the fields must be set before the task starts.
Imports EnsinoBasico.ModGeral
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DALDTOs
Imports EnsinoBasico.Reports.Profissional
Imports System.IO
Imports InovarMais.Reporting
Imports EnsinoBasico.Msg
Imports InovarMais.Core.Extensions

Public Class P042
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True sends the result as a file download; False publishes an ImprimeRelatorio message on Bus
    ''' instead. The interface Print(send) sets it before the dialog opens.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private ServicoCurso As New CursoService
    Private ServicoImpressoes As New ImpressoesService
    Private ServicoTurma As New TurmaService
    Private sFCT As New FCTService

#Region "Mapas Antigos"

    ''' <summary>
    ''' When True, the class IDs come from the session report selection, and the dialog is populated
    ''' with the negated flag.
    ''' </summary>
    Private _VeioDoMenuRelatorios As Boolean = False

    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = True
    Private _GetValorFormulaParaMinutosTempoLectivo As Double = 0
    ''' <summary>
    ''' Defaults to 2 and is recomputed on each run: 3 for school years from 2011, or 0.1 when
    ''' minimum-hours validation is off. It is passed to the service and printed as the MinimoHoras
    ''' formula.
    ''' </summary>
    Private _HorasMinimo As Double = 2
    ''' <summary>
    ''' Footer model name, switched to "Mod. P042a" whenever a nonzero absence threshold for losing
    ''' the subsidy is chosen.
    ''' </summary>
    Private _NomeReport As String = "Mod. P042"
    Private _DataInicio As Date = Nothing
    Private _DataFim As Date = Nothing
    Private _Titulo As String = ""
    Private _IncluirFaltasRecuperadas As Boolean = False
    Private _NumeroFaltasPerdeDireitoSubsidio As Integer = 0
    ''' <summary>
    ''' One exported stream per rendered page set (per class, per month, per 23-day chunk). It holds
    ''' Excel streams instead of PDF streams when _impressaoEmExcel is set, and it is cleared at the
    ''' start of each run.
    ''' </summary>
    Private _ListaPDF As New List(Of Stream)
    Private _LTurmas As New List(Of Integer)
    Private _AnoCurricular123 As Boolean = False
    Private _IncluirSumariosFCTNormais As Boolean = False
    Private _SumariosPorHoraInicioFim As Boolean
    Private _RecuperacaoPorDataSumario As Boolean = False
    ''' <summary>
    ''' Sorting precedence in GeraRelatorio: alphabetical wins, then process number when
    ''' _ConfigeOrdemTurma is set, otherwise the class order number.
    ''' </summary>
    Private _Ordenacaoalfabetica As Boolean = True
    Private _ConfigeOrdemTurma As Boolean = False

    Private _impressaoEmExcel As Boolean = False

    Private _IncluirAssiduidadeFCT As Boolean = True

    Private _IncluirSabados As Boolean = False

#End Region

    ''' <summary>
    ''' The button label is resolved through EscolaService from the menu name, and clicks are routed
    ''' to the parameterless Print.
    ''' </summary>
    Public Sub New(nomeMenu As String, VeioDoMenuRelatorios As Boolean)

        MyBase.New()
        Me.NomeOriginalBotao = "P042"

        Me.ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P042")
        Me.ButtonToolTip = "Relação de horas frequentadas pelos alunos - diário"

        '----------------------------------
        _VeioDoMenuRelatorios = VeioDoMenuRelatorios

        SetActionToPrintClick(AddressOf Print)

    End Sub

    ''' <summary>
    ''' Stores the delivery mode, then runs the same dialog flow as a button click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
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

    ''' <summary>
    ''' Starts with every ReportDataNeeded value set to False so the dictionary is complete, then
    ''' marks only Turma and Turmas as required.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim lr As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each RDN As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                lr(RDN) = False
            Next

            lr(ReportDataNeeded.Turma) = True
            lr(ReportDataNeeded.Turmas) = True
            Return lr
        End Get
    End Property

    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.EnsinoProfissional}
        End Get
    End Property

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

#Region "ANTIGO MAPAS"

    ''' <summary>
    ''' The dialog limits dates to one school year; for AnoLectivoInteiro 2023 that is 01-09-2023 to
    ''' 31-08-2024, since &amp; binds looser than + and the year is added before concatenation.
    ''' </summary>
    Private Sub Print()

        Dim sAnoLectivoP As SessionHelperAnoLectivoProfissional = SessionHelper.GetFromSession.AnoLectivoProfissional
        Dim f As New JEscolherDadosP042 With
            {
                .Data_Minima = CDateMinha("01-09-" & sAnoLectivoP.AnoLectivoInteiro),
                .Data_Maxima = CDateMinha("31-08-" & sAnoLectivoP.AnoLectivoInteiro + 1)
            }

        f.PopulateForm(Not _VeioDoMenuRelatorios)
        ' The dialog invokes ImprimeMapa042 with the chosen options when the user confirms
        ' printing.
        f.PodeImprimir = AddressOf ImprimeMapa042
        f.ShowDialog()

    End Sub

    ''' <summary>
    ''' Snapshots every value the background task needs into fields, because GeraMapa takes no
    ''' parameters. It then fills _LTurmas and starts the task.
    ''' </summary>
    Private Sub ImprimeMapa042(DataDe As Date, DataAte As Date, IncluirFaltasRecuperadas As Boolean,
                               ValidarMinimoHoras As Boolean,
                               NumeroFaltasPerdeDireitoSubsidio As Integer, TodasTurmas As Boolean,
                               IncluirSumariosNormaisFCT As Boolean, RecuperacaoPorDataSumario As Boolean,
                               OrdenacaoAlfabetica As Boolean, impressaoExcel As Boolean, IncluirAssiduidadeFCT As Boolean, IncluirSabados As Boolean)
        Dim ASH As SessionHelper = SessionHelper.GetFromSession
        Dim aph As ApplicationHelper = ApplicationHelper.GetFromApplication

        _LogotiposRelatoriosDataTable = aph.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = aph.Escola_Profissional.NomeImpressao

        _AnoLectivoTexto = ASH.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = aph.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = aph.Config_profissional.MostraLicencaNosRelatorios
        _GetValorFormulaParaMinutosTempoLectivo = GetValorFormulaParaMinutosTempoLectivo()
        _AnoCurricular123 = aph.Config_profissional.AnoCurricular123
        _RecuperacaoPorDataSumario = RecuperacaoPorDataSumario
        _Ordenacaoalfabetica = OrdenacaoAlfabetica
        _ConfigeOrdemTurma = aph.Config_profissional.NumPautaTurmaProcesso
        _IncluirAssiduidadeFCT = IncluirAssiduidadeFCT
        _IncluirSabados = IncluirSabados

        ' The lists persist between runs on the same button, so leftovers from a previous print
        ' must be removed first.
        _ListaPDF.Clear()
        _LTurmas.Clear()

        If NumeroFaltasPerdeDireitoSubsidio <> 0 Then
            _NomeReport = "Mod. P042a"
        Else
            _NomeReport = "Mod. P042"
        End If

        If ASH.AnoLectivoProfissional.AnoLectivoInteiro >= 2011 Then
            _HorasMinimo = 3
        Else
            _HorasMinimo = 2
        End If

        ' Turning validation off overrides the year-based minimum, for example 3 becomes 0.1.
        If Not ValidarMinimoHoras Then
            _HorasMinimo = 0.1
        End If

        If IncluirFaltasRecuperadas Then
            _Titulo = " (Com Faltas Recuperadas)"
        Else
            _Titulo = ""
        End If

        _DataInicio = DataDe.Date
        _DataFim = DataAte.Date
        _IncluirFaltasRecuperadas = IncluirFaltasRecuperadas
        _NumeroFaltasPerdeDireitoSubsidio = NumeroFaltasPerdeDireitoSubsidio
        _IncluirSumariosFCTNormais = IncluirSumariosNormaisFCT
        _SumariosPorHoraInicioFim = aph.Config_profissional.SumariosPorHoraInicioFim
        _impressaoEmExcel = impressaoExcel

        ' Class selection has three sources: the report menu's selected classes, every course's
        ' current-year class, or the single class chosen for the current year.
        If _VeioDoMenuRelatorios Then
            _LTurmas = ASH.Report.Turmas.Keys.ToList
        Else

            If TodasTurmas Then

                Dim ct = ServicoCurso.PreencheCursosDisponiveis(ASH.AnoLectivoProfissional.AnoLectivoInteiro,
                                                                aph.Escola.ID,
                                                                2,
                                                                aph.Config_profissional.AnoCurricular123)

                Dim b As Boolean

                ' b is always True, so each branch tests whether that curricular year's label
                ' equals the current school year. Only the first matching year adds its class,
                ' giving at most one class per course.
                For Each c In ct

                    b = True
                    If b = (c.Ano1Texto = ASH.AnoLectivoProfissional.AnoLectivoTexto) Then
                        _LTurmas.Add(c.PK_Turma1)
                    ElseIf b = (c.Ano2Texto = ASH.AnoLectivoProfissional.AnoLectivoTexto) Then
                        _LTurmas.Add(c.PK_Turma2)
                    ElseIf b = (c.Ano3Texto = ASH.AnoLectivoProfissional.AnoLectivoTexto) Then
                        _LTurmas.Add(c.PK_Turma3)
                    End If

                Next

            Else
                Dim IDTurma As Integer = ASH.ReportProfissional.GetIdTurmaPeloAnoLetivo(ASH.AnoLectivoProfissional.AnoLectivoTexto)
                ' A non-positive ID means no class for this school year, leaving _LTurmas empty,
                ' and the run ends with the "no records" warning.
                If IDTurma > 0 Then
                    _LTurmas.Add(IDTurma)
                End If

            End If

        End If

        ' GeraMapa runs in the background, and MostrarPDFGerado is called afterwards to show the
        ' error or deliver the output.
        Me.StartAsyncTask(AddressOf GeraMapa, AddressOf MostrarPDFGerado, 900, "", Nothing)

    End Sub

    ''' <summary>
    ''' A non-empty value makes MostrarPDFGerado show this text instead of any output; GeraMapa
    ''' resets it at every run.
    ''' </summary>
    Dim _ErroBarraProgresso As String = ""

    Private Sub GeraMapa()

        _ErroBarraProgresso = ""

        Try

            For T As Integer = 0 To _LTurmas.Count - 1

                Dim IDTurma As Integer = _LTurmas(T)
                Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(IDTurma, _AnoCurricular123)
                Dim AnoInicioFim As String = ServicoTurma.DaAnoInicioFimCurso(IDTurma)
                Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)
                Dim LDiasFCT As List(Of Date) = sFCT.GetDiasFCT(IDTurma, _DataInicio, _DataFim)

                ' The month loop in GeraReports builds every date with _DataInicio.Year, so a
                ' range such as 15-12-2023 to 10-01-2024 is rejected. The check sits inside the
                ' loop, so it stops before any class is rendered.
                If _DataInicio.Year <> _DataFim.Year Then
                    _ErroBarraProgresso = "As Datas têm que estar no mesmo Ano."
                    Exit Sub
                End If

                GeraReports(IDTurma, NomeTurma, NomeCurso, AnoInicioFim, LDiasFCT)

            Next

            Exit Sub

        Catch EX As Exception
            ' Any failure is shown as the full exception text, and streams already added for
            ' earlier classes are not delivered.
            _ErroBarraProgresso = EX.ToString

        Finally
            ' Runs on every path, including the early Exit Sub, so the completion callback always
            ' fires.
            SetAsyncTaskAsFinished()
        End Try

    End Sub

    ''' <summary>
    ''' Walks each month from the start month to the end month. For each month it builds the list of
    ''' reportable days and queries hours per student. It renders one report, or two when the month
    ''' has more than 23 days, and carries each student's running totals into the next month.
    ''' </summary>
    Private Sub GeraReports(ByVal IDTurma As Integer, ByVal NomeTurma As String, ByVal NomeCurso As String,
                            ByVal AnoInicioFim As String, LDiasFCT As List(Of Date))

        ' Holds the previous month's result so AumentaTotais can accumulate Total and DisAReceber
        ' across months.
        Dim DTAluno As New DataTable
        ' Only a multi-month range puts the month name into the DIAS header; a single month passes
        ' 0 and keeps the report default.
        Dim IncluirCriterioMes As Boolean = _DataInicio.Month <> _DataFim.Month

        For Mes As Integer = _DataInicio.Month To _DataFim.Month

            Dim Data As New Date(_DataInicio.Year, Mes, 1)
            Dim PrimeiroDia As DateTime = Data.Date
            Dim ListaDias As New List(Of String)

            ' Day i is normally the month's first day plus i-1, but i=1 in the start month is the
            ' range start itself. If the range starts on the 10th, i=1 gives the 10th, i=2..9 give
            ' days before the start that are filtered out, and i=10 gives the 10th again, which
            ' the Contains checks keep from being added twice.
            For i As Integer = 1 To 31

                Dim DataInicio As Date

                If i = 1 Then
                    If Mes = _DataInicio.Month Then
                        DataInicio = _DataInicio.Date
                    Else
                        DataInicio = PrimeiroDia
                    End If
                Else
                    Data = DateAdd(DateInterval.Day, i - 1, PrimeiroDia)
                    DataInicio = Data.Date
                End If

                ' Past the month end, for example i=31 in a 30-day month lands on the next month's
                ' first day, and the loop stops.
                If DataInicio.Month <> Mes Then Exit For

                'não meter dias de antes
                If DataInicio.Date >= _DataInicio.Date Then

                    'dia de fct vale tudo
                    If LDiasFCT.Contains(DataInicio) Then
                        'É de FCT
                        If Not ListaDias.Contains(DataInicio.ToShortDateString) Then
                            ListaDias.Add(DataInicio.ToShortDateString)
                        End If
                    Else 'Não é de FCT

                        ' Saturdays count only when chosen; Sundays are never listed unless they
                        ' are FCT days.
                        If DataInicio.DayOfWeek = DayOfWeek.Saturday AndAlso _IncluirSabados Then
                            If Not ListaDias.Contains(DataInicio.ToShortDateString) Then
                                ListaDias.Add(DataInicio.ToShortDateString)
                            End If
                        Else
                            'se não for sabado ou domingo é dia normal
                            If DataInicio.DayOfWeek <> DayOfWeek.Saturday AndAlso DataInicio.DayOfWeek <> DayOfWeek.Sunday Then
                                If Not ListaDias.Contains(DataInicio.ToShortDateString) Then
                                    ListaDias.Add(DataInicio.ToShortDateString)
                                End If
                            End If
                        End If


                    End If

                    ' Stops at the range end, so the last month ends on _DataFim rather than on
                    ' the month's last day.
                    If DataInicio = _DataFim.Date Then Exit For

                End If
            Next

            ' Pads the list to 23 entries with "0", because GeraRelatorio fills exactly the
            ' columns Dia1 to Dia23. With 21 listed days, two "0" entries are added; with 23 or
            ' more, nothing is added.
            For i As Integer = ListaDias.Count To 22
                ListaDias.Add("0")
            Next

            ' More than 23 days, for example a month with Saturdays included, needs a second page.
            ' The first query receives the full list, and the second receives days from index 23
            ' onward, padded back to 23.
            If ListaDias.Count > 23 Then

                Dim DT As DataTable = ServicoImpressoes.ImprimirHorasAlunosDiario(IDTurma, 0, 0, ListaDias, _
                                                                                  _HorasMinimo, _
                                                                                  _GetValorFormulaParaMinutosTempoLectivo,
                                                                                  _IncluirFaltasRecuperadas,
                                                                                  _NumeroFaltasPerdeDireitoSubsidio,
                                                                                  _IncluirAssiduidadeFCT,
                                                                                  _IncluirSumariosFCTNormais,
                                                                                  _SumariosPorHoraInicioFim,
                                                                                  _RecuperacaoPorDataSumario,
                                                                                  New List(Of Integer))

                ' Adds the previous month's totals onto this month's rows, then keeps a copy as
                ' the new running base. A student with 5 hours in September and 7 in October shows
                ' 12 on the October page.
                AumentaTotais(DTAluno, DT)
                DTAluno = DT.Copy

                Dim ListaDias_Segunda_Parte As New List(Of String)
                For i As Integer = 23 To ListaDias.Count - 1
                    ListaDias_Segunda_Parte.Add(ListaDias(i))
                Next

                For i As Integer = ListaDias_Segunda_Parte.Count To 22
                    ListaDias_Segunda_Parte.Add("0")
                Next

                Dim DT_Segunda_Parte As DataTable = ServicoImpressoes.ImprimirHorasAlunosDiario(
                    IDTurma, 0, 0,
                    ListaDias_Segunda_Parte,
                    _HorasMinimo, _GetValorFormulaParaMinutosTempoLectivo,
                    _IncluirFaltasRecuperadas,
                    _NumeroFaltasPerdeDireitoSubsidio,
                    _IncluirAssiduidadeFCT,
                    _IncluirSumariosFCTNormais,
                    _SumariosPorHoraInicioFim,
                    _RecuperacaoPorDataSumario,
                                                                                  New List(Of Integer))

                For Each Linha_Parte_2 As DataRow In DT_Segunda_Parte.Rows

                    ' Copies the first part's accumulated totals onto the same student in the
                    ' second part, so both pages of the month print identical Total and
                    ' DisAReceber.
                    For Each LinhaP1 As DataRow In DT.Select("IDAluno = " & CInt(Linha_Parte_2("IDAluno")) & "")
                        Linha_Parte_2("Total") = LinhaP1.Try("Total", 0R)
                        Linha_Parte_2("DisAReceber") = LinhaP1.Try("DisAReceber", 0)
                    Next

                Next

                DT_Segunda_Parte.AcceptChanges()

                If DT.Rows.Count > 0 Then
                    Dim R As Stream = GeraRelatorio(DT, ListaDias, _DataInicio, _DataFim, _HorasMinimo, NomeCurso, NomeTurma, AnoInicioFim, _Titulo, _NomeReport, If(IncluirCriterioMes, Mes, 0))
                    If R IsNot Nothing Then _ListaPDF.Add(R)
                End If

                ' Any nonzero row count converts to True.
                If DT_Segunda_Parte.Rows.Count Then
                    Dim R As Stream = GeraRelatorio(DT_Segunda_Parte, ListaDias_Segunda_Parte, _DataInicio, _DataFim, _HorasMinimo, NomeCurso, NomeTurma, AnoInicioFim, _Titulo, _NomeReport, If(IncluirCriterioMes, Mes, 0))
                    If R IsNot Nothing Then _ListaPDF.Add(R)
                End If

            Else

                Dim DT As DataTable = ServicoImpressoes.ImprimirHorasAlunosDiario(IDTurma, 0, 0, ListaDias, _HorasMinimo, _
                    _GetValorFormulaParaMinutosTempoLectivo,
                    _IncluirFaltasRecuperadas,
                    _NumeroFaltasPerdeDireitoSubsidio,
                    _IncluirAssiduidadeFCT,
                    _IncluirSumariosFCTNormais,
                    _SumariosPorHoraInicioFim,
                    _RecuperacaoPorDataSumario, New List(Of Integer))

                AumentaTotais(DTAluno, DT)
                DTAluno = DT.Copy

                If DT.Rows.Count Then
                    Dim R As Stream = GeraRelatorio(DT, ListaDias, _DataInicio, _DataFim, _HorasMinimo, NomeCurso, NomeTurma, AnoInicioFim, _Titulo, _NomeReport, If(IncluirCriterioMes, Mes, 0))
                    If R IsNot Nothing Then _ListaPDF.Add(R)
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' For each student row in the current table, adds the matching previous row's Total (rounded
    ''' to 2 decimals) and DisAReceber. Students absent from the previous table keep their own
    ''' values, and an empty previous table (the first month) changes nothing.
    ''' </summary>
    Private Sub AumentaTotais(ByVal DTAnterior As DataTable, ByVal DTAtual As DataTable)

        If DTAnterior.Rows.Count = 0 Then Exit Sub

        For Each LinhaAtual As DataRow In DTAtual.Rows

            For Each LinhaAnterior As DataRow In DTAnterior.Select("IDAluno = " & CInt(LinhaAtual("IDAluno")) & "")

                Dim Total As Double = UtilService.Arredonda(LinhaAtual.Try("Total", 0R) + LinhaAnterior.Try("Total", 0R), 2)
                Dim DisAReceber As Integer = LinhaAtual.Try("DisAReceber", 0) + LinhaAnterior.Try("DisAReceber", 0)

                LinhaAtual("Total") = Total

                LinhaAtual("DisAReceber") = DisAReceber

            Next

        Next

        ' Commits the edited values so the rows carry no pending changes before they are copied
        ' and bound.
        DTAtual.AcceptChanges()

    End Sub


    ''' <summary>
    ''' Runs after the background task. A stored error takes priority, then an empty result gives a
    ''' warning. Otherwise the streams become one merged PDF or a zip of .xls files, either
    ''' downloaded or published for the session depending on _send.
    ''' </summary>
    Private Sub MostrarPDFGerado()

        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        If _ListaPDF.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        If _send Then
            If _impressaoEmExcel Then
                SendFile(Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"), "Relacao_Horas_Frequentadas_Alunos.zip", DownloadContentType.App_Zip)
            Else
                SendFile(Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "Relacao_Horas_Frequentadas_Alunos.pdf", DownloadContentType.Pdf)
            End If
        Else
            If _impressaoEmExcel Then
                Bus.Publish(New ImprimeRelatorio(SessionId,
                                                 Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"),
                                                 "Relacao_Horas_Frequentadas_Alunos",
                                                 ".zip",
                                                 DownloadContentType.App_Zip))
            Else
                Bus.Publish(New ImprimeRelatorio(SessionId,
                                                 Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False),
                                                 "Relacao_Horas_Frequentadas_Alunos",
                                                 ".pdf",
                                                 DownloadContentType.Pdf))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Orders the rows, binds them and the logo table to the report and its two subreports, and
    ''' fills the header, day-column and footer formulas. It then exports to Excel or PDF according
    ''' to the chosen output.
    ''' </summary>
    Private Function GeraRelatorio(ByVal DT As DataTable, ByVal ListaDias As List(Of String), ByVal DataDe As Date, ByVal DataAte As Date, _
                                   ByVal HorasMinimo As Double, ByVal NomeCurso As String, ByVal NomeTurma As String, ByVal AnoInicioFim As String, _
                                   ByVal Titulo As String, ByVal NomeReport As String, ByVal Mes As Integer) As Stream

        Dim S As Stream = Nothing
        Dim DTOrdenado As New DataTable

        If _Ordenacaoalfabetica Then
            DTOrdenado = DT.Sort("NomeAluno", True).ToTable
        ElseIf _ConfigeOrdemTurma Then
            DTOrdenado = DT.Sort("NumeroProcesso", True).ToTable
        Else
            DTOrdenado = DT.Sort("NumeroOrdem", True).ToTable
        End If

        Using R As New P042_Relacao_Horas_Frequentadas_Alunos

            R.Database.Tables(0).SetDataSource(DTOrdenado)
            R.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            R.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

            ' Text formulas are wrapped in single quotes to form string literals, with school,
            ' course and class names passed through FazTexto first.
            R.Subreports(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & FazTexto(_EscolaNomeEscolaImpressao) & "'"
            R.Subreports(0).DataDefinition.FormulaFields.Item("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            R.Subreports(0).DataDefinition.FormulaFields.Item("AnoInicioFim").Text = "'" & AnoInicioFim & "'"
            R.DataDefinition.FormulaFields.Item("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
            R.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"

            R.DataDefinition.FormulaFields.Item("DataDeXaY").Text = "'De " & DataDe.ToShortDateString & " Até " & DataAte.ToShortDateString & "'"

            R.DataDefinition.FormulaFields.Item("FaltasRecuperadas").Text = "'" & Titulo & "'"
            If Mes <> 0 Then R.DataDefinition.FormulaFields.Item("DiasTitulo").Text = "'DIAS (" & UtilService.DaNomeMes(Mes, False, True) & ")'"

            ' Each Dia column shows the day of month parsed back from its date string, or 0 for
            ' padding entries.
            For i As Integer = 0 To 22

                If ListaDias(i) = "0" Then
                    R.DataDefinition.FormulaFields.Item("Dia" & (i + 1) & "").Text = "'" & ListaDias(i) & "'"
                Else
                    R.DataDefinition.FormulaFields.Item("Dia" & (i + 1) & "").Text = "'" & CDateMinha(ListaDias(i)).Day & "'"
                End If
            Next

            ' The numeric formula needs a dot decimal separator, so a culture-formatted 0,1
            ' becomes 0.1.
            R.DataDefinition.FormulaFields.Item("MinimoHoras").Text = Replace(HorasMinimo, ",", ".") & ""
            R.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'" & NomeReport & "'"
            R.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & FazTexto(_LicenciadoNosRelatorios) & "'"
            R.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & _NomeEmpresaNosRelatorios & "'"
            ' Concatenating the Boolean gives True or False as formula text.
            R.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""

            If _impressaoEmExcel Then
                S = R.ExportToStream(CrystalDecisions.Shared.ExportFormatType.Excel)
            Else
                S = R.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
            End If

        End Using

        ' The stream comes from the export, so it is returned after the Using block disposes the
        ' report.
        Return S

    End Function

#End Region
End Class
