' Produces a class timetable PDF for each week between two chosen dates, for one or more selected
' classes. Print gathers the class IDs and opens a date-range dialog. The dialog's callback,
' VerificaMapa077b, copies school, year and configuration values into fields and starts CriaMapa
' as a background task. CriaMapa walks each class and each week, calling GeraMapa to render one
' PDF stream per week. MostraResultados then merges the streams and delivers them. The background
' work reads only the fields, so they must be filled before StartAsyncTask is called.
#Region " Imports "

Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALIDENT

#End Region

''' <summary>
''' Report button for the weekly timetable report; the shared fields below carry state from the
''' dialog callback through the background task to the result handler.
''' </summary>
Public Class P077b
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

#Region " Atributos "
    ''' <summary>
    ''' Chooses how MostraResultados delivers the merged PDF: True sends it as a file download,
    ''' False publishes it on the message bus. It stays True unless Print(send) changes it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()


    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoProfessor As New InovarProfissionalDAL.DAL.ProfessorService

    ''' <summary>
    ''' Per-class values, overwritten at the start of each class in CriaMapa and read by GeraMapa
    ''' for every week of that class.
    ''' </summary>
    Private _DTTurma As New DataTable
    Private _DirT As String = ""
    Private _DirC As String = ""
    Private _NomeCurso As String = ""
    Private _AnoInicioFimCurso As String = ""

    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _NomeDaTurma As String = ""
    Private _AnoLectivoTexto As String = ""

    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False

    Private _DataInicio As Date = Date.MinValue
    Private _DataFim As Date = Date.MinValue

    Private _IDDaEscola As Integer = 0
    ''' <summary>
    ''' Holds one PDF stream per rendered week, ordered by class and then by week. It is replaced
    ''' with a new list on each run, so streams from an earlier run are not merged again.
    ''' </summary>
    Private _ListaPDF As List(Of IO.Stream) = New List(Of IO.Stream)

    Private _AnoLectivoInicio1Periodo As Date = Date.MinValue
    Private _AnoLectivoFim3Periodo As Date = Date.MinValue

    Private _SumariosPorHoraInicioFim As Boolean = False
    Private _MostraNomeReduzidoDocente As Boolean = False
    Private _AnoCurricular123 As Boolean = False

    Private _ValorFormulaParaMinutosTempoLectivo As Double = 0

    ''' <summary>
    ''' Distinct class IDs for the current run, rebuilt on every Print.
    ''' </summary>
    Private _Turmas As New List(Of Integer)
    ''' <summary>
    ''' Full exception text from the background task. An empty value means the run succeeded, and
    ''' MostraResultados checks it before anything else.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
#End Region

#Region " Objectos Utilizador "
    Private mySession As SessionHelper = SessionHelper.GetFromSession
    Private app As ApplicationHelper = ApplicationHelper.GetFromApplication
#End Region

#Region " Constructor "
    ''' <summary>
    ''' Gets the button label from the school service using the menu name and the report code, and
    ''' sends clicks to the parameterless Print, which opens the dialog.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)
        NomeOriginalBotao = "P077b"
        ButtonToolTip = "Horário letivo (entre datas)" ' Title
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Entry point for the interface caller: it records the delivery choice and then follows the
    ''' same dialog flow as a click.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
#End Region

#Region " Export Interfaces "

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every enum value is first set to False, so any value not switched on below is
            ' reported as not needed. Only the class and class-list entries are set to True.
            Dim res = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each ev As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(ev) = False
            Next
            res(ReportDataNeeded.Turma) = True
            res(ReportDataNeeded.Turmas) = True
            Return res
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {46}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
#End Region

#Region " Metodos Privados "

    Private Sub Print()
        _Turmas.Clear()
        ' When the session holds a single selected class but no list, that class is added to the
        ' session's list, so both selection styles follow one path. For example, FK_Turma 12 with
        ' an empty list becomes the list {12}.
        If mySession.Report.Turmas.Count = 0 AndAlso mySession.Report.FK_Turma <> 0 Then
            mySession.Report.Turmas.Add(mySession.Report.FK_Turma, mySession.Report.Nome_Turma)
        End If
        For Each t As KeyValuePair(Of Integer, String) In mySession.Report.Turmas
            ' A class ID that appears more than once is kept only once.
            If Not _Turmas.Contains(t.Key) Then
                _Turmas.Add(t.Key)
            End If
        Next
        If _Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        Dim ImprimirPorIntervaloDatas As New JEscolherIntervaloDatasProfissional
        ' The dialog is limited to the school year. If AnoLectivoInteiro is 2023, the range runs
        ' from 01-09-2023 to 31-08-2024.
        ImprimirPorIntervaloDatas.Data_Minima = Utils.CDateMinha("01-09-" & mySession.AnoLectivoProfissional.AnoLectivoInteiro)
        ImprimirPorIntervaloDatas.Data_Maxima = Utils.CDateMinha("31-08-" & (mySession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
        ImprimirPorIntervaloDatas.MostraOpcaoWord = False
        ' The dialog calls VerificaMapa077b when the user confirms. Of its arguments, only the two
        ' dates are used.
        ImprimirPorIntervaloDatas.PodeImprimir = AddressOf VerificaMapa077b
        ImprimirPorIntervaloDatas.ShowDialog()
    End Sub


    Private Sub VerificaMapa077b(ByVal DataDe As Date, ByVal DataAte As Date, ByVal ImpWord As Boolean, ByVal MostraDataImpressao As Boolean,
                                 ByVal AlunosPorNumeroProcesso As Boolean, ByVal TodasDisciplinasCurso As Boolean)

        Cursor = Cursors.WaitCursor

        ' The background task reads these copies rather than the session and application objects.
        _IDDaEscola = app.Escola.ID
        _AnoLectivoInicio1Periodo = mySession.AnoLectivoProfissional.AnoLectivoInicio1Periodo
        _AnoLectivoFim3Periodo = mySession.AnoLectivoProfissional.AnoLectivoFim3Periodo

        _LogotiposRelatoriosDataTable = app.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = app.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = mySession.AnoLectivoProfissional.AnoLectivoTexto

        _LicenciadoNosRelatorios = app.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = app.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = app.Config_profissional.MostraLicencaNosRelatorios
        _SumariosPorHoraInicioFim = app.Config_profissional.SumariosPorHoraInicioFim

        ' Time parts are removed so the week loop compares whole days.
        _DataInicio = DataDe.Date
        _DataFim = DataAte.Date


        _MostraNomeReduzidoDocente = EnsinoBasico.Vars.SingularCases.EscolaProfissionalIxtalor()

        _AnoCurricular123 = app.Config_profissional.AnoCurricular123
        _ValorFormulaParaMinutosTempoLectivo = app.Config_profissional.GetValorFormulaParaMinutosTempoLectivo(mySession.AnoLectivoProfissional.AnoLectivoInteiro)


        _ListaPDF = New List(Of IO.Stream)
        Cursor = Cursors.Default
        ' CriaMapa runs first and MostraResultados runs after it.
        StartAsyncTask(AddressOf CriaMapa, AddressOf MostraResultados, 300, "", Nothing)
    End Sub

    Private Sub CriaMapa()
        ' Cleared so an error from an earlier run is not shown again.
        _ErroBarraProgresso = ""

        Try

            For Each IDTurma In _Turmas
                ' The class name, course and course years are read again for each class and
                ' overwrite the shared fields.
                _NomeDaTurma = ServicoTurma.DaNomeDaTurma(IDTurma, _AnoCurricular123)

                _NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)
                _AnoInicioFimCurso = ServicoTurma.DaAnoInicioFimCurso(IDTurma)

                ' A new two-column table for each class lists disciplines and their teachers.
                ' GeraMapa binds it to the first subreport.
                _DTTurma = New DataTable
                _DirT = ""
                _DirC = ""
                _DTTurma.Columns.Add("Disciplina", GetType(String))
                _DTTurma.Columns.Add("Professor", GetType(String))
                _DTTurma.AcceptChanges()

                For Each rRow In ServicoTurma.DaListaDisciplinasTurma(IDTurma, _ValorFormulaParaMinutosTempoLectivo, False)
                    Dim Prof As String = ""
                    Dim ListaProfessores As New List(Of Integer)
                    ' The discipline with this ID is left out of the list.
                    If rRow.Pk_Disciplina <> 323 Then
                        For Each Pro In ServicoProfessor.DaListaProfessoresTurmaDisciplina(rRow.Pk_OfertaCurricular)
                            ' Only active teachers are included, and each teacher ID is added
                            ' once, with names joined by "; ". Active entries A, B, A give "A; B".
                            If Pro.Activo Then
                                If Not ListaProfessores.Contains(Pro.FK_Professor) Then
                                    If Trim(Prof) = "" Then
                                        Prof = Pro._NomeReduzido
                                    Else
                                        Prof += "; " & Pro._NomeReduzido
                                    End If
                                End If

                                ListaProfessores.Add(Pro.FK_Professor)
                            End If
                        Next
                        _DTTurma.Rows.Add(rRow.NomeExtenso, Prof)
                    End If
                Next
                _DTTurma.AcceptChanges()


                Dim t = New Turma(IDTurma)
                ' A director's name stays empty when no ID is set or when the loaded record IsNew.
                If t.Fk_ProfessorDirectorTurmaHasValue Then
                    Dim prof As New Professor(t.Fk_ProfessorDirectorTurma)
                    If Not prof.IsNew Then
                        _DirT = prof.Nome
                    End If
                End If

                If t.Fk_ProfessorDirectorCursoHasValue Then
                    Dim prof As New Professor(t.Fk_ProfessorDirectorCurso)
                    If Not prof.IsNew Then
                        _DirC = prof.Nome
                    End If
                End If

                Dim UtilServicoSemanas As New InovarProfissionalDAL.DAL.UtilService
                Dim dataDeTrabalho As Date = _DataInicio
                While UtilServicoSemanas.DaDatasSemana(dataDeTrabalho, True)(0) <= _DataFim
                    Dim PDFDaTurma = GeraMapa(dataDeTrabalho, IDTurma)
                    ' Streams that come back as Nothing are skipped, so they add no page to the
                    ' merged file.
                    If PDFDaTurma IsNot Nothing Then
                        _ListaPDF.Add(PDFDaTurma)
                    End If
                    ' Each week is reached by stepping seven days from the start date. The
                    ' loop stops once the week holding the stepped date begins after _DataFim,
                    ' so the week that holds the end date is always printed.
                    dataDeTrabalho = DateAdd(DateInterval.Day, 7, dataDeTrabalho)
                End While

            Next
        Catch ex As Exception
            ' The error is stored as text so the UI step can show it. An exception stops the
            ' remaining classes and weeks, and the error branch is shown even if some streams were
            ' already made.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' Runs on both success and failure, so MostraResultados is always reached.
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Renders the timetable for the week that holds umaDataDaSemana as one PDF stream. It uses the
    ''' week's date list for the data query, for the heading text and for the day column titles.
    ''' </summary>
    Private Function GeraMapa(ByVal umaDataDaSemana As Date, ByVal IDTurma As Integer) As IO.Stream
        Dim UtilServico As New InovarProfissionalDAL.DAL.UtilService
        Dim ImpressoesServico As New InovarProfissionalDAL.DAL.ImpressoesService
        Dim res As IO.Stream = Nothing

        Dim ListagemDatas As List(Of Date) = UtilServico.DaDatasSemana(umaDataDaSemana, True)

        Dim HorarioLectivo As DataTable = ImpressoesServico.ImprimirMapa077(_IDDaEscola, IDTurma, ListagemDatas, _AnoLectivoInicio1Periodo, _AnoLectivoFim3Periodo, _SumariosPorHoraInicioFim,
                                                                            _MostraNomeReduzidoDocente)
        Dim Semana As String = ""
        Dim InicioSemana As Date
        Dim FimSemana As Date
        ' The heading depends on where the week's first date and its second-to-last date fall. In
        ' the same month it reads "Semana de 03 a 07 de <month> de 2024". Across two months it
        ' names both months with one year, and across two years it gives each date its own year.
        ' Days below 10 get a leading zero.
        If ListagemDatas.Count <> 0 Then
            InicioSemana = ListagemDatas(0)
            FimSemana = New Date
            FimSemana = ListagemDatas(ListagemDatas.Count - 2)
            If InicioSemana.Month = FimSemana.Month Then
                Semana = "Semana de " & If(InicioSemana.Day < 10, "0", "") & InicioSemana.Day
                Semana = Semana & " a " & If(FimSemana.Day < 10, "0", "") & FimSemana.Day & " de " & UtilService.DaNomeMes(ListagemDatas(0).Month, False, True) & " de " & InicioSemana.Year
            ElseIf InicioSemana.Year = FimSemana.Year Then
                Semana = "Semana de " & If(InicioSemana.Day < 10, "0", "") & InicioSemana.Day & " de " & UtilService.DaNomeMes(InicioSemana.Month, False, True)
                Semana = Semana & " a " & If(FimSemana.Day < 10, "0", "") & FimSemana.Day & " de " & UtilService.DaNomeMes(FimSemana.Month, False, True) & " de " & InicioSemana.Year
            Else
                Semana = "Semana de " & If(InicioSemana.Day < 10, "0", "") & InicioSemana.Day & " de " & UtilService.DaNomeMes(InicioSemana.Month, False, True) & " de " & InicioSemana.Year
                Semana = Semana & " a " & If(FimSemana.Day < 10, "0", "") & FimSemana.Day & " de " & UtilService.DaNomeMes(FimSemana.Month, False, True) & " de " & FimSemana.Year
            End If
        End If

        Dim MostraSabado As Boolean = False
        Dim Mapa As CrystalDecisions.CrystalReports.Engine.ReportDocument = New P077b_Horario_Turma
        ' The Saturday layout is used only when some row has a non-empty Saturday discipline. The
        ' weekday-only document is disposed before it is replaced.
        If HorarioLectivo.Select("Disciplina_Sabado <> ''").Length > 0 Then
            MostraSabado = True
            Mapa.Dispose()
            Mapa = New P077b_Horario_Turma_Sab
        End If
        ' The report document is disposed once the export to a stream is done.
        Using Mapa
            ' Subreport 0 gets the discipline/teacher table, subreports 1 and 2 get the logo
            ' table, and the main report gets the timetable rows.
            Mapa.Database.Tables(0).SetDataSource(HorarioLectivo)
            Mapa.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            Mapa.Subreports(2).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            Mapa.Subreports(0).Database.Tables(0).SetDataSource(_DTTurma)

            ' Each formula value is wrapped in single quotes so the report reads it as a string
            ' literal. Most texts go through FazTexto first, but the course years, school year and
            ' week heading are inserted as they are.
            Mapa.Subreports(1).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
            Mapa.Subreports(1).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(_NomeCurso) & "'"
            Mapa.Subreports(1).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & _AnoInicioFimCurso & "'"

            Mapa.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(_NomeDaTurma) & "'"
            Mapa.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"

            Mapa.DataDefinition.FormulaFields("DiaXaDiaY_Mes_Ano").Text = "'" & Semana & "'"
            ' The column titles pair a weekday label with the date at that position in the week
            ' list: positions 0 to 4 for Monday to Friday, and position 5 only for the Saturday
            ' layout.
            Mapa.DataDefinition.FormulaFields("Segunda").Text = "'" & UtilsProfissional.FazTexto("2ª Feira" & vbNewLine & ListagemDatas(0).ToShortDateString) & "'"
            Mapa.DataDefinition.FormulaFields("Terca").Text = "'" & UtilsProfissional.FazTexto("3ª Feira" & vbNewLine & ListagemDatas(1).ToShortDateString) & "'"
            Mapa.DataDefinition.FormulaFields("Quarta").Text = "'" & UtilsProfissional.FazTexto("4ª Feira" & vbNewLine & ListagemDatas(2).ToShortDateString) & "'"
            Mapa.DataDefinition.FormulaFields("Quinta").Text = "'" & UtilsProfissional.FazTexto("5ª Feira" & vbNewLine & ListagemDatas(3).ToShortDateString) & "'"
            Mapa.DataDefinition.FormulaFields("Sexta").Text = "'" & UtilsProfissional.FazTexto("6ª Feira" & vbNewLine & ListagemDatas(4).ToShortDateString) & "'"
            If MostraSabado = True Then
                Mapa.DataDefinition.FormulaFields("Sabado").Text = "'" & UtilsProfissional.FazTexto("Sábado" & vbNewLine & ListagemDatas(5).ToShortDateString) & "'"
            End If
            Mapa.Subreports(0).DataDefinition.FormulaFields("DirectorCurso").Text = "'" & UtilsProfissional.FazTexto(_DirC) & "'"
            Mapa.Subreports(0).DataDefinition.FormulaFields("DirectorTurma").Text = "'" & UtilsProfissional.FazTexto(_DirT) & "'"

            Mapa.Subreports(2).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P077b'"
            Mapa.Subreports(2).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
            Mapa.Subreports(2).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
            ' The flag is written without quotes, so the formula gets a Boolean value rather than
            ' a string.
            Mapa.Subreports(2).DataDefinition.FormulaFields("MostraLicenciamento").Text = CStr(_MostraLicencaNosRelatorios)

            res = Mapa.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
        End Using
        Return res
    End Function

    Private Sub MostraResultados()

        ' Order of checks: a stored error is shown first, then an empty result gets a no-data
        ' message, and only otherwise are all week streams merged into one PDF named
        ' Horario_Turma.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        ElseIf _ListaPDF.Count = 0 Then
            Cursor = Cursors.Default
            MyMsg.Print("Impressões", "Não existem dados para Imprimir.")
        Else
            If _send Then
                ' The streams are merged once on each branch, in the order they were added to
                ' _ListaPDF.
                SendFile(Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "Horario_Turma.pdf", InovarMais.Core.Shared.DownloadContentType.PDF)
            Else
                Bus.Publish(New EnsinoBasico.Msg.ImprimeRelatorio(Me.SessionId, Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "Horario_Turma", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
            End If
        End If
    End Sub
#End Region

End Class
