' Produces, for one chosen month, a daily report of the hours each student attended in each class,
' as Crystal Reports PDFs or as Excel workbooks. Print opens a selection dialog and hands it
' AbreProgresso as its callback. AbreProgresso copies the chosen options and the needed session
' and application settings into fields, builds the list of class ids and starts a background task.
' ImprimeMapa012 runs on that task: for each class it works out which days of the month get a
' column, fetches the hour data and renders one stream per page into _LPDF through GeraRelatorio
' or GeraExcel. When the task finishes, MostrarPDFGerado shows any captured error, or merges the
' streams and then downloads or publishes them, depending on _send.
Imports InovarProfissionalDAL.DAL
Imports InovarServices
Imports InovarAlunos.Relatorios.Crystal
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Shared
Imports System.IO
Imports i9.ExcelManager
Imports CrystalDecisions.Shared

''' <summary>
''' Report button for the professional teaching level; the IAmReportButton members let a caller run
''' it without a click through Print(send) and read the produced bytes back through PDF.
''' </summary>
Public Class P012
    Inherits ButtonReport_Profissional

    Implements IAmReportButton

    ''' <summary>
    ''' Chooses the delivery route in MostrarPDFGerado: True downloads the file to the user and
    ''' False publishes it as a bus message; it is set back to True after every run so a later click
    ''' downloads again.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Last produced output bytes, even when that output is an xlsx or a zip; Nothing until a run
    ''' completes.
    ''' </summary>
    Private _pdf() As Byte
    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Dim ServicoUtil As New InovarServices.GLOBAL_.UtilService
    Dim ServicoCurso As New CursoService
    Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private sFCT As New FCTService
    ''' <summary>
    ''' Run options and settings are copied into these fields in AbreProgresso before the task
    ''' starts; ImprimeMapa012 and GeraRelatorio read the fields instead of the session or
    ''' application objects.
    ''' </summary>
    Private _IDMes As Integer = 0
    Private _NomeMes As String = ""
    Private _IncluirFaltasRecuperadas As Boolean
    Private _ValidarMinimoHoras As Boolean
    Private _AnoLectivoInteiro As Integer = 0
    Private _FormulaParaMinutosTempoLectivo As Double = 0
    Private _LogotiposRelatoriosDataTable As DataTable = New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LTurmas As List(Of Integer) = New List(Of Integer)
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean
    Private _AnoCurricular123 As Boolean = False
    Private _NomeAno As String = ""
    Private _IncluirSumariosFCTNormais As Boolean = False
    Private _SumariosPorHoraInicioFim As Boolean
    Private _RecuperacaoPorDataSumario As Boolean = False
    Private _imprimirEmExcel As Boolean = False
    Private _IncluirAssiduidadeFCT As Boolean = True
    Private _ListaPKSMatriculas As List(Of Integer) = New List(Of Integer)

    ''' <summary>
    ''' The button text comes from EscolaService, using the menu name and the "P012" code; clicks
    ''' are routed to the parameterless Print.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        MyBase.NomeOriginalBotao = "P012"
        Me.ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P012")
        Me.ButtonToolTip = "Relação de horas frequentadas pelos alunos - diário"

        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    ''' <summary>
    ''' Entry used through IAmReportButton: send False makes the result be published instead of
    ''' downloaded, then the same dialog flow runs.
    ''' </summary>
    Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Only shows the selection dialog; generation starts only if the dialog calls AbreProgresso.
    ''' </summary>
    Private Overloads Sub Print()
        Dim DT As New DataTable
        DT = Me.ServicoUtil.DaTabelaMesesLectivos

        Dim s As SessionHelper = SessionHelper.GetFromSession
        Dim IDTurmaAEscolher As Integer = 0
        ' Select Case True takes the first of the three session course slots whose academic-year
        ' text equals the current professional year; if none matches, 0 is passed to the dialog as
        ' the preselected class.
        Select Case True
            Case (s.ReportProfissional.Cursos_AnoLectivo1 = s.AnoLectivoProfissional.AnoLectivoTexto)
                IDTurmaAEscolher = s.ReportProfissional.Cursos_IDTurma1
            Case (s.ReportProfissional.Cursos_AnoLectivo2 = s.AnoLectivoProfissional.AnoLectivoTexto)
                IDTurmaAEscolher = s.ReportProfissional.Cursos_IDTurma2
            Case (s.ReportProfissional.Cursos_AnoLectivo3 = s.AnoLectivoProfissional.AnoLectivoTexto)
                IDTurmaAEscolher = s.ReportProfissional.Cursos_IDTurma3
        End Select
        Dim frmNew As New JEscolherDadosP012 With {
           .DT_Meses = DT
        }
        frmNew.PopulateForm(IDTurmaAEscolher)
        ' Generation depends on the dialog invoking this delegate with the user's choices.
        frmNew.PodeImprimir = AddressOf Me.AbreProgresso
        frmNew.ShowDialog()
    End Sub

    ''' <summary>
    ''' Every field must be filled before StartAsyncTask, since the task body reads only fields. The
    ''' ListaPKSMatriculas list is kept by reference and passed unchanged to every data query.
    ''' </summary>
    Private Sub AbreProgresso(IDMes As Integer, NomeMes As String, IncluirFaltasRecuperadas As Boolean, ValidarMinimoHoras As Boolean, TodasTurmas As Boolean, ImpExcel As Boolean, ImpSumariosNormaisFCT As Boolean, RecuperacaoPorDataSumario As Boolean, IncluirAssiduidadeFCT As Boolean, ListaPKSMatriculas As List(Of Integer))
        Dim a As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim s As SessionHelper = SessionHelper.GetFromSession

        Me._IDMes = IDMes
        Me._NomeMes = NomeMes
        Me._IncluirFaltasRecuperadas = IncluirFaltasRecuperadas
        Me._ValidarMinimoHoras = ValidarMinimoHoras
        ' Both collections are rebuilt on each run so streams or classes from a previous run are
        ' not reported again.
        _LPDF = New List(Of Stream)
        Me._LTurmas = New List(Of Integer)
        Me._AnoCurricular123 = a.Config_profissional.AnoCurricular123
        Me._NomeAno = s.ReportProfissional.NomeAnoDoProfissional
        Me._IncluirSumariosFCTNormais = ImpSumariosNormaisFCT
        _SumariosPorHoraInicioFim = a.Config_profissional.SumariosPorHoraInicioFim
        Me._RecuperacaoPorDataSumario = RecuperacaoPorDataSumario
        Me._imprimirEmExcel = ImpExcel
        Me._IncluirAssiduidadeFCT = IncluirAssiduidadeFCT
        Me._ListaPKSMatriculas = ListaPKSMatriculas

        If TodasTurmas Then
            ' With TodasTurmas, each course returned for the current year adds the class of the
            ' first of its three year slots whose text matches the current year. A course with no
            ' matching slot adds nothing, so the list can end up empty, and the run then warns
            ' that there is nothing to print.
            For Each cursoOferecidoDto As DTOCursosOferecidos In Me.ServicoCurso.PreencheCursosDisponiveis(s.AnoLectivoProfissional.AnoLectivoInteiro, a.Escola.ID, 2, a.Config_profissional.AnoCurricular123)
                Select Case True
                    Case cursoOferecidoDto.Ano1Texto = s.AnoLectivoProfissional.AnoLectivoTexto
                        Me._LTurmas.Add(cursoOferecidoDto.PK_Turma1)
                    Case cursoOferecidoDto.Ano2Texto = s.AnoLectivoProfissional.AnoLectivoTexto
                        Me._LTurmas.Add(cursoOferecidoDto.PK_Turma2)
                    Case cursoOferecidoDto.Ano3Texto = s.AnoLectivoProfissional.AnoLectivoTexto
                        Me._LTurmas.Add(cursoOferecidoDto.PK_Turma3)
                End Select
            Next
        Else
            ' Without TodasTurmas, at most one class is used, picked by the same slot rule as in
            ' Print; if no slot matches, _LTurmas stays empty.
            Select Case True
                Case s.ReportProfissional.Cursos_AnoLectivo1 = s.AnoLectivoProfissional.AnoLectivoTexto
                    Me._LTurmas.Add(s.ReportProfissional.Cursos_IDTurma1)
                Case s.ReportProfissional.Cursos_AnoLectivo2 = s.AnoLectivoProfissional.AnoLectivoTexto
                    Me._LTurmas.Add(s.ReportProfissional.Cursos_IDTurma2)
                Case s.ReportProfissional.Cursos_AnoLectivo3 = s.AnoLectivoProfissional.AnoLectivoTexto
                    Me._LTurmas.Add(s.ReportProfissional.Cursos_IDTurma3)
            End Select
        End If

        Me._AnoLectivoInteiro = s.AnoLectivoProfissional.AnoLectivoInteiro
        Me._FormulaParaMinutosTempoLectivo = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo()
        Me._LogotiposRelatoriosDataTable = a.Escola_Profissional.LogotiposRelatoriosDataTable
        Me._EscolaNomeEscolaImpressao = a.Escola_Profissional.NomeImpressao
        Me._AnoLectivoTexto = s.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = a.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = a.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = a.Config_profissional.MostraLicencaNosRelatorios

        ' ImprimeMapa012 runs as the task and MostrarPDFGerado runs after it finishes.
        Me.StartAsyncTask(AddressOf Me.ImprimeMapa012, AddressOf Me.MostrarPDFGerado, 300, "", Nothing)
    End Sub

    ''' <summary>
    ''' Holds the full text of any exception from the task; MostrarPDFGerado checks it first and
    ''' shows it instead of any output.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    ''' <summary>
    ''' Each class yields one page, or two when it has more than 23 listed days; all pages go into
    ''' _LPDF in class order.
    ''' </summary>
    Private Sub ImprimeMapa012()
        _ErroBarraProgresso = ""
        Try
            For i As Integer = 0 To Me._LTurmas.Count - 1
                Dim ListaDias As List(Of String) = New List(Of String)
                Dim pkTurmas As Integer = _LTurmas(i)
                Dim T As New Turma(pkTurmas)
                Dim NomeTurma As String = Me.ServicoTurma.DaNomeDaTurma(pkTurmas, _AnoCurricular123)
                Dim NomeCurso As String = Me.ServicoCurso.DaNomeCursoPelaTurma(pkTurmas)
                Dim AnoInicioFim As String = Me.ServicoTurma.DaAnoInicioFimCurso(pkTurmas)
                Dim AnoLectivoNumerico As Integer = T.AnoLectivo
                Dim AnoLectivoMes As Integer = 0
                ' The academic year starts in September: months 9 to 12 belong to the calendar
                ' year stored on the class and the other months to the next year. For example,
                ' month 3 for a class with AnoLectivo N uses year N+1.
                Select Case _IDMes
                    Case 9, 10, 11, 12
                        AnoLectivoMes = AnoLectivoNumerico
                    Case Else
                        AnoLectivoMes = AnoLectivoNumerico + 1
                End Select
                Dim SumariosAoSabado As Boolean = (New ProfessorWebServise).checkSumariosAoSabado(pkTurmas, AnoLectivoMes, _IDMes)
                Dim ListaDiasFCT_Mes As List(Of Date) = Me.sFCT.GetDiasFCTMesAno(pkTurmas, AnoLectivoMes, _IDMes)
                Dim TextoDia As String = ""
                ' Builds ListaDias as day numbers in text form. IsDate rejects days the month
                ' lacks, such as 30 and 31 in February. A remaining day is kept if it is an FCT
                ' day of the class, whatever its weekday. Otherwise it is kept if it falls Monday
                ' to Friday, or on a Saturday when the class has Saturday summaries.
                For Dia As Integer = 1 To 31
                    If Dia < 10 Then
                        TextoDia = "0" & CType(Dia, String)
                    Else
                        TextoDia = Dia
                    End If
                    'Gerar isto com base no mês selecionado!!!!!
                    If IsDate(TextoDia & "-" & CType(IIf(_IDMes < 10, "0", ""), String) & _IDMes & "-" & AnoLectivoMes) Then
                        Dim TextoData As String = TextoDia & "-" & CType(IIf(_IDMes < 10, "0", ""), String) & _IDMes & "-" & AnoLectivoMes
                        Dim DataAVerificar As Date = Utils.CDateMinha(TextoData)
                        If ListaDiasFCT_Mes.Contains(DataAVerificar) Then
                            ListaDias.Add(Dia)
                        ElseIf DataAVerificar.DayOfWeek <> DayOfWeek.Sunday Then
                            If DataAVerificar.DayOfWeek <> DayOfWeek.Saturday OrElse SumariosAoSabado Then
                                ListaDias.Add(Dia)
                            End If
                        End If
                    End If
                Next
                ' Pads with "0" up to 23 entries, the number of day columns the report has, and a
                ' "0" marks an unused column. For example, 21 listed days gain two "0" entries,
                ' while a list already above 23 is left as is.
                For i1 As Integer = ListaDias.Count To 22
                    ListaDias.Add("0")
                Next
                ' The first value is the threshold passed to the data query and the second,
                ' slightly lower one goes to the report's MinimoHoras formula. They are 2 and
                ' 1.99, or 3 and 2.99 when the academic year is 2012 or later. With minimum-hours
                ' validation off, the query gets 0.1 while the report value stays unchanged.
                Dim MinimoHoras As Double = 2
                Dim MinimoHorasReport As Double = 1.99
                If _AnoLectivoInteiro >= 2012 Then
                    MinimoHoras = 3
                    MinimoHorasReport = 2.99
                End If
                If _ValidarMinimoHoras = False Then MinimoHoras = 0.1

                ' More than 23 days do not fit one page, so the month is split. The first page
                ' uses the full list, of which GeraRelatorio shows only the first 23. A second
                ' page gets the days from index 23 onward, padded again to 23; for example, 25
                ' days give a second page with 2 days and 21 "0" columns.
                If ListaDias.Count > 23 Then
                    Dim DTHoras As DataTable = Me.ServicoImpressoes.ImprimirHorasAlunosDiario(pkTurmas,
                                                                                              _IDMes,
                                                                                              AnoLectivoMes,
                                                                                              ListaDias,
                                                                                              MinimoHoras,
                                                                                              _FormulaParaMinutosTempoLectivo,
                                                                                              _IncluirFaltasRecuperadas, 0,
                                                                                              _IncluirAssiduidadeFCT,
                                                                                              _IncluirSumariosFCTNormais,
                                                                                              _SumariosPorHoraInicioFim,
                                                                                              _RecuperacaoPorDataSumario,
                                                                                              _ListaPKSMatriculas)
                    _LPDF.Add(GeraRelatorio(NomeCurso, NomeTurma, AnoInicioFim, DTHoras, _NomeMes, ListaDias, MinimoHorasReport))
                    Dim ListaDias2 As List(Of String) = New List(Of String)
                    For j As Integer = 23 To ListaDias.Count - 1
                        ListaDias2.Add(ListaDias(j))
                    Next
                    For i1 As Integer = ListaDias2.Count To 22
                        ListaDias2.Add("0")
                    Next
                    Dim DTHoras2 As DataTable = Me.ServicoImpressoes.ImprimirHorasAlunosDiario(pkTurmas,
                                                                                              _IDMes,
                                                                                              AnoLectivoMes,
                                                                                              ListaDias2,
                                                                                              MinimoHoras,
                                                                                              _FormulaParaMinutosTempoLectivo,
                                                                                              _IncluirFaltasRecuperadas, 0,
                                                                                              _IncluirAssiduidadeFCT,
                                                                                              _IncluirSumariosFCTNormais,
                                                                                              _SumariosPorHoraInicioFim,
                                                                                              _RecuperacaoPorDataSumario,
                                                                                              _ListaPKSMatriculas)

                    ' Second-page rows take Total and DisAReceber from the first query's row for
                    ' the same IDAluno, so both pages show totals from the query that saw the
                    ' whole month. A student missing from the first table keeps the second query's
                    ' values. This lookup needs DTHoras to keep its IDAluno column, which is why
                    ' GeraRelatorio hands GeraExcel a copy.
                    For Each RowDisc2 As DataRow In DTHoras2.Rows
                        For Each RowNew As DataRow In DTHoras.Select("IDAluno = " & CInt(RowDisc2("IDAluno")) & "")
                            RowDisc2("Total") = CDbl(RowNew("Total"))
                            RowDisc2("DisAReceber") = CDbl(RowNew("DisAReceber"))
                        Next
                    Next
                    DTHoras2.AcceptChanges()
                    _LPDF.Add(GeraRelatorio(NomeCurso, NomeTurma, AnoInicioFim, DTHoras2, _NomeMes, ListaDias2, MinimoHorasReport))
                Else
                    Dim DTHoras As DataTable = Me.ServicoImpressoes.ImprimirHorasAlunosDiario(pkTurmas,
                                                                                              _IDMes,
                                                                                              AnoLectivoMes,
                                                                                              ListaDias,
                                                                                              MinimoHoras,
                                                                                              _FormulaParaMinutosTempoLectivo,
                                                                                              _IncluirFaltasRecuperadas, 0,
                                                                                              _IncluirAssiduidadeFCT,
                                                                                              _IncluirSumariosFCTNormais,
                                                                                              _SumariosPorHoraInicioFim,
                                                                                              _RecuperacaoPorDataSumario,
                                                                                              _ListaPKSMatriculas)
                    _LPDF.Add(GeraRelatorio(NomeCurso, NomeTurma, AnoInicioFim, DTHoras, _NomeMes, ListaDias, MinimoHorasReport))
                End If
            Next
        Catch ex As Exception
            ' Any failure stops the remaining classes. Streams already added stay in _LPDF but are
            ' not delivered, because the error is checked first.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' Runs on success and on failure alike, so the finishing callback always fires.
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Renders one page as a stream. ListaDias must hold at least 23 entries, since Dia1 to Dia23
    ''' and the Excel day columns read indexes 0 to 22.
    ''' </summary>
    Private Function GeraRelatorio(NomeCurso As String,
                                   NomeTurma As String,
                                   AnoInicioFim As String,
                                   DT As DataTable,
                                   NomeMes As String,
                                   ListaDias As List(Of String),
                                   MinimoHorasReport As Double) As Stream
        If _imprimirEmExcel Then
            ' Excel output skips Crystal entirely; GeraExcel removes and renames columns, so it
            ' works on a copy and the caller's table stays intact.
            Return GeraExcel(DT.Copy, ListaDias)
        End If
        Dim s As Stream = Nothing
        Using rpt As New P012_Relacao_Horas_Frequentadas_Alunos

            ' Subreport 0 carries the header (school, course, years) and subreport 1 the footer
            ' (model name and licensing); both are bound to the logos table.
            rpt.Database.Tables(0).SetDataSource(DT)
            rpt.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            rpt.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            ' Text formulas are written as single-quoted Crystal string literals.
            rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
            rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & AnoInicioFim & "'"
            rpt.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
            rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"
            rpt.DataDefinition.FormulaFields("Mês").Text = "'" & NomeMes & "'"
            ' The number is turned into text with the current culture, and any comma is swapped
            ' for a dot so the formula reads a numeric literal. For example, "2,99" becomes 2.99.
            rpt.DataDefinition.FormulaFields("MinimoHoras").Text = Replace(MinimoHorasReport, ",", ".")
            For i As Integer = 0 To 22
                rpt.DataDefinition.FormulaFields("Dia" & CType(i + 1, String) & "").Text = "'" & ListaDias(i) & "'"
            Next
            rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P012'"
            rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
            rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
            ' A Boolean joined with an empty string becomes "True" or "False", which the formula
            ' reads as a boolean literal.
            rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""
            If _imprimirEmExcel Then
                s = rpt.ExportToStream(ExportFormatType.Excel)
            Else
                s = rpt.ExportToStream(ExportFormatType.PortableDocFormat)
            End If
        End Using
        Return s
    End Function

    ''' <summary>
    ''' Runs after the background task ends, whether it succeeded or failed.
    ''' </summary>
    Private Sub MostrarPDFGerado()
        ' On the error path the exception text is shown and nothing is delivered.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            _send = True
            Return
        End If
        ' No streams means that no class was selected or matched.
        If _LPDF.Count = 0 Then
            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            _send = True
            Exit Sub
        End If

        Dim DCT As DownloadContentType = DownloadContentType.PDF
        Dim Ext As String = ".pdf"
        If _imprimirEmExcel Then
            DCT = DownloadContentType.Excel
            Ext = ".xlsx"
        End If
        Dim NomeFicheiro As String = "Horas_Frequentadas_Alunos"
        ' A single stream is delivered as is. Several streams are zipped for Excel or merged into
        ' one PDF. In every case the bytes are either downloaded or published together with the
        ' session id.
        If _LPDF.Count = 1 Then
            _pdf = _LPDF(0).ToByteArray
            If _send Then SendFile(_pdf, NomeFicheiro & Ext, DCT) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeFicheiro, Ext, DCT))
        Else
            If _imprimirEmExcel Then
                _pdf = Zip.CompressStreamsToByteArray(_LPDF, Ext)
                If _send Then SendFile(_pdf, NomeFicheiro & ".zip", DCT) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeFicheiro, ".zip", DCT))
            Else
                _pdf = Utils.JuntarVariosPDFsNumSo(Me, _LPDF, False)
                If _send Then SendFile(_pdf, NomeFicheiro & Ext, DCT) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeFicheiro, Ext, DCT))
            End If
        End If
        ' Restores the default so a later plain click downloads.
        _send = True
    End Sub

    ''' <summary>
    ''' Turns the report table into an xlsx sheet: the IDAluno and NumeroOrdem columns are dropped,
    ''' and each of the 23 fixed day columns is renamed to its day number or removed when its entry
    ''' is "0". For example, if the first listed day is 2, column PrimeiroDia becomes "2". The table
    ''' must contain all these named columns, or the removal or lookup throws.
    ''' </summary>
    Private Function GeraExcel(DT As DataTable, ListaDias As List(Of String)) As Stream
        DT.Columns.Remove("IDAluno")
        DT.Columns.Remove("NumeroOrdem")
        PrepareTable(DT, "PrimeiroDia", ListaDias(0))
        PrepareTable(DT, "SegundoDia", ListaDias(1))
        PrepareTable(DT, "TerceiroDia", ListaDias(2))
        PrepareTable(DT, "QuartoDia", ListaDias(3))
        PrepareTable(DT, "QuintoDia", ListaDias(4))
        PrepareTable(DT, "SextoDia", ListaDias(5))
        PrepareTable(DT, "SetimoDia", ListaDias(6))
        PrepareTable(DT, "OitavoDia", ListaDias(7))
        PrepareTable(DT, "NonoDia", ListaDias(8))
        PrepareTable(DT, "DecimoDia", ListaDias(9))
        PrepareTable(DT, "DecimoPrimeiroDia", ListaDias(10))
        PrepareTable(DT, "DecimoSegundoDia", ListaDias(11))
        PrepareTable(DT, "DecimoTerceiroDia", ListaDias(12))
        PrepareTable(DT, "DecimoQuartoDia", ListaDias(13))
        PrepareTable(DT, "DecimoQuintoDia", ListaDias(14))
        PrepareTable(DT, "DecimoSextoDia", ListaDias(15))
        PrepareTable(DT, "DecimoSetimoDia", ListaDias(16))
        PrepareTable(DT, "DecimoOitavoDia", ListaDias(17))
        PrepareTable(DT, "DecimoNonoDia", ListaDias(18))
        PrepareTable(DT, "VigesimoDia", ListaDias(19))
        PrepareTable(DT, "VigesimoPrimeiroDia", ListaDias(20))
        PrepareTable(DT, "VigesimoSegundoDia", ListaDias(21))
        PrepareTable(DT, "VigesimoTerceiroDia", ListaDias(22))
        Return New InovarServices.GLOBAL_.UtilService().ByteArrayToStream(DT.ExportToNewXLSXByteArrayExcel(False, ""))
    End Function

    ''' <summary>
    ''' Renames or removes one day column according to its entry in ListaDias.
    ''' </summary>
    Private Sub PrepareTable(DT As DataTable, Coluna As String, Dia As String)
        If Dia <> "0" Then
            DT.Columns(Coluna).ColumnName = Dia
        Else
            DT.Columns.Remove(Coluna)
        End If
        DT.AcceptChanges()
    End Sub

    ''' <summary>
    ''' One stream per rendered page, filled by ImprimeMapa012 and read by MostrarPDFGerado; it is
    ''' reset in AbreProgresso.
    ''' </summary>
    Private _LPDF As List(Of Stream) = New List(Of Stream)

    ''<summary>Devolve o conteúdo de um documento PDF, como array de bytes</summary>
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            ' Returns whatever the last run left, including Excel or zip bytes.
            Return _pdf
        End Get
    End Property

    ''<summary>Devolve o Nome Extenso do relatório</summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ''<summary>Devolve o Nome Reduzido (abreviado) do relatório</summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    ''<summary>Devolve o tipo de Dados necessários para gerar o relatório</summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Adds one entry for each ReportDataNeeded value.
            Dim lngDic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each needed As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                lngDic(needed) = False
                'Estes estão todos a False porque não são necessários. 
                'Se no futuro um relatório do Ensino Básico precisar de um destes tipos de alunos colocamo-lo a True
            Next
            Return lngDic
        End Get
    End Property

    ''<summary>Devolve o Nível de Ensino nos quais este relatório pode ser usado</summary>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Only the professional level is offered.
            Return {NivelEnsino.Profissional}
        End Get
    End Property

End Class
