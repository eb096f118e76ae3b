' Builds the weekly class timetable report for one or more classes and exports it as PDF, Word or
' Excel. Print copies school and session settings into fields, resolves the class list and the
' week's dates, then opens a format chooser. The chooser's callback, XPTO, stores the format and
' starts an async task. GeraReport renders one Crystal Reports document per class into _ListaPDF,
' and MostrarPDFGerado then sends or publishes the result. The fields are the only channel between
' these steps, so Print must run first. The shared GetDados builds the same timetable as typed
' objects, without any session.
Imports InovarMais.Core.Extensions.Data

Public Class P077
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Set by Print(send). When True, MostrarPDFGerado downloads the file with SendFile; when
    ''' False, it publishes a Msg.ImprimeRelatorio on the bus.
    ''' </summary>
    Dim _send As Boolean = True
    Private _pdf() As Byte

    Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoProfessor As New InovarProfissionalDAL.DAL.ProfessorService
    ''' <summary>
    ''' The fields from here down to _EscolaProfissionalIxtalor are refilled from application and
    ''' session settings at the start of every Print, and GeraReport later reads them on the async
    ''' task.
    ''' </summary>
    Private _IDEscola As Integer = 0
    Private _AnoLectivoInicio1Periodo As DateTime = Nothing
    Private _AnoLectivoFim3Periodo As DateTime = Nothing
    Private _SumariosPorHoraInicioFim As Boolean = False
    Private _ValorFormulaParaMinutosTempoLectivo As Double = 0.0
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _NomeImpressao As String = ""
    Private _AnoCurricular123 As Boolean = False
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    ''' <summary>
    ''' Dates of the week that contains _umaDataDaSemana, as returned by DaDatasSemana. They are
    ''' passed to ImprimirMapa077 to select the timetable rows.
    ''' </summary>
    Private _datasDaSemana As New List(Of Date)
    Private _EscolaProfissionalIxtalor As Boolean = False


    Private _umaDataDaSemana As Date = Nothing
    ''' <summary>
    ''' Distinct class IDs in session order. GeraReport produces one exported document for each.
    ''' </summary>
    Private _Turmas As New List(Of Integer)
    ''' <summary>
    ''' Format chosen in the dialog. It picks both the Crystal export format and how
    ''' MostrarPDFGerado packages the streams.
    ''' </summary>
    Private _tipo As InovarMais.Core.Shared.DownloadContentType
    ''' <summary>
    ''' Holds one exported stream per class, which may be Word or Excel despite the name. It is
    ''' cleared at each Print.
    ''' </summary>
    Private _ListaPDF As New List(Of IO.Stream)
    ''' <summary>
    ''' Full exception text captured by GeraReport. A non-blank value makes MostrarPDFGerado show it
    ''' instead of any output.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    ''' <summary>
    ''' Resolves the button caption through EscolaService from the menu name, using "P077" as the
    ''' report key, and registers Print as the click action.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P077"
        ButtonToolTip = "Horário letivo"
        Dim ServicoEscola As New InovarProfissionalDAL.DAL.EscolaService
        ButtonText = ServicoEscola.DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value is reported as False except Turma and Turmas, so only class
    ''' selection is requested.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each DataType As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(DataType) = False
            Next
            result(ReportDataNeeded.Turma) = True
            result(ReportDataNeeded.Turmas) = True

            Return result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Snapshots settings, builds the class list and week, and stops with a warning when no class
    ''' is selected. Otherwise it shows the chooser, which drives the rest.
    ''' </summary>
    Private Sub Print()


        Dim session = SessionHelper.GetFromSession
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication
        _ListaPDF.Clear()
        _ErroBarraProgresso = ""

        _IDEscola = app.Escola.ID
        _AnoLectivoInicio1Periodo = session.AnoLectivoProfissional.AnoLectivoInicio1Periodo
        _AnoLectivoFim3Periodo = session.AnoLectivoProfissional.AnoLectivoFim3Periodo
        _SumariosPorHoraInicioFim = app.Config_profissional.SumariosPorHoraInicioFim
        _ValorFormulaParaMinutosTempoLectivo = app.Config_profissional.GetValorFormulaParaMinutosTempoLectivo(session.AnoLectivoProfissional.AnoLectivoInteiro)
        _LogotiposRelatoriosDataTable = app.Escola_Profissional.LogotiposRelatoriosDataTable
        _NomeImpressao = app.Escola_Profissional.NomeImpressao
        _AnoCurricular123 = app.Config_profissional.AnoCurricular123
        _AnoLectivoTexto = session.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = app.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = app.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = app.Config_profissional.MostraLicencaNosRelatorios
        _EscolaProfissionalIxtalor = EnsinoBasico.Vars.SingularCases.EscolaProfissionalIxtalor()

        _Turmas.Clear()

        ' Defaults to today. A session DataHorario replaces it only when its year is after 1900,
        ' so an unset date such as the Date default is ignored.
        _umaDataDaSemana = Date.Now.Date
        If session.Report.DataHorario.Year > 1900 Then _umaDataDaSemana = session.Report.DataHorario
        ' When no list was selected but a single class is set, that class is added to the
        ' session's Turmas dictionary itself, so the change persists in the session.
        If session.Report.Turmas.Count = 0 AndAlso session.Report.FK_Turma <> 0 Then
            session.Report.Turmas.Add(session.Report.FK_Turma, session.Report.Nome_Turma)
        End If

        ' Duplicate keys are skipped, so each class prints once.
        For Each item As KeyValuePair(Of Integer, String) In session.Report.Turmas
            If Not _Turmas.Contains(item.Key) Then _Turmas.Add(item.Key)
        Next

        ' The week is computed before the empty-list check, even on the path that returns early.
        _datasDaSemana = ServicoUtil.DaDatasSemana(_umaDataDaSemana, True)

        If _Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' Nothing is generated unless the dialog invokes PodeImprimir. XPTO receives the chosen
        ' format.
        Dim escolher As New JEscolherTipoRelatorioProfissional
        escolher.PopulateForm(True)
        escolher.PodeImprimir = AddressOf XPTO
        escolher.ShowDialog()

    End Sub

    ''' <summary>
    ''' Runs GeraReport as the background work and MostrarPDFGerado once it completes. The 300, ""
    ''' and Nothing arguments are passed through unchanged.
    ''' </summary>
    Private Sub XPTO(Tipo As InovarMais.Core.Shared.DownloadContentType)
        _tipo = Tipo
        StartAsyncTask(AddressOf GeraReport, AddressOf MostrarPDFGerado, 300, "", Nothing)
    End Sub

    Private Sub Imprime(Tipo As InovarMais.Core.Shared.DownloadContentType)

    End Sub

    ''' <summary>
    ''' Renders and exports one report per class in _Turmas. Any exception ends the loop, leaving
    ''' earlier streams in _ListaPDF, but the stored error text makes MostrarPDFGerado show the
    ''' error instead. The Finally block always marks the task finished so the completion step runs.
    ''' </summary>
    Private Sub GeraReport()
        Try
            For Each turmaID In _Turmas
                Dim nomeCurso = ServicoCurso.DaNomeCursoPelaTurma(turmaID)
                Dim dadosHorario = ServicoImpressoes.ImprimirMapa077(_IDEscola, turmaID, _datasDaSemana, _AnoLectivoInicio1Periodo, _AnoLectivoFim3Periodo, _SumariosPorHoraInicioFim, _EscolaProfissionalIxtalor)

                ' Two-column table for subreport 0: one row per discipline with the teacher names.
                Dim dtDisciplinas As New DataTable
                dtDisciplinas.Columns.Add("Disciplina", GetType(String))
                dtDisciplinas.Columns.Add("Professor", GetType(String))
                dtDisciplinas.AcceptChanges()

                For Each item In ServicoTurma.DaListaDisciplinasTurma(turmaID, _ValorFormulaParaMinutosTempoLectivo, False)

                    Dim nomes As String = ""
                    Dim professoresIDs As New List(Of Integer)
                    ' A discipline with Pk_Disciplina 323 gets no row at all.
                    If item.Pk_Disciplina <> 323 Then
                        For Each prof In ServicoProfessor.DaListaProfessoresTurmaDisciplina(item.Pk_OfertaCurricular)
                            ' Only active teachers are listed, in service order, joined with "; "
                            ' and skipping repeated FK_Professor IDs. For example, A(5), B(7),
                            ' A(5) gives "A; B".
                            If prof.Activo Then
                                If Not professoresIDs.Contains(prof.FK_Professor) Then
                                    If Trim(nomes) = "" Then
                                        nomes = prof._NomeReduzido
                                    Else
                                        nomes += "; " & prof._NomeReduzido
                                    End If
                                End If
                                professoresIDs.Add(prof.FK_Professor)
                            End If
                        Next
                        ' The row is added even when no active teacher exists, leaving Professor
                        ' empty.
                        dtDisciplinas.Rows.Add(item.NomeExtenso, nomes)
                    End If

                Next
                dtDisciplinas.AcceptChanges()


                Dim diretorCurso As String = ""
                Dim diretorTurma As String = ""
                ' Director names stay empty when the class has no director key or when the
                ' referenced professor loads as new, meaning not found.
                Dim turma As New InovarProfissionalDAL.DAL.Turma(turmaID)

                If turma.Fk_ProfessorDirectorTurmaHasValue Then
                    Dim teste As New InovarProfissionalDAL.DALIDENT.Professor(turma.Fk_ProfessorDirectorTurma)
                    If Not teste.IsNew Then
                        diretorTurma = teste.Nome
                    End If
                End If

                If turma.Fk_ProfessorDirectorCursoHasValue Then
                    Dim teste As New InovarProfissionalDAL.DALIDENT.Professor(turma.Fk_ProfessorDirectorCurso)
                    If Not teste.IsNew Then
                        diretorCurso = teste.Nome
                    End If
                End If

                ' The default template has no Saturday column. If any timetable row has a
                ' non-empty Disciplina_Sabado, it is disposed and replaced by the Saturday
                ' variant.
                Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = New P077_Horario_Turma
                If dadosHorario.Select("Disciplina_Sabado <> ''").Length > 0 Then
                    report.Dispose()
                    report = New P077_Horario_Turma_Sab
                End If

                ' Using disposes whichever template was chosen once its stream is exported.
                Using report


                    ' Table bindings by subreport index: 0 gets disciplines and directors, 1 gets
                    ' logos plus school and course, and 2 gets logos plus licensing text. The
                    ' template's subreport order must match these indexes.
                    report.Database.Tables(0).SetDataSource(dadosHorario)
                    report.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                    report.Subreports(2).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                    report.Subreports(0).Database.Tables(0).SetDataSource(dtDisciplinas)


                    ' Formula text must be a quoted string literal, hence the surrounding single
                    ' quotes. AnoInicioFim and AnoLectivo are inserted without FazTexto.
                    report.Subreports(1).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_NomeImpressao) & "'"
                    report.Subreports(1).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(nomeCurso) & "'"
                    report.Subreports(1).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(turmaID) & "'"

                    report.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(ServicoTurma.DaNomeDaTurma(turmaID, _AnoCurricular123)) & "'"
                    report.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"


                    report.Subreports(0).DataDefinition.FormulaFields("DirectorCurso").Text = "'" & UtilsProfissional.FazTexto(diretorCurso) & "'"
                    report.Subreports(0).DataDefinition.FormulaFields("DirectorTurma").Text = "'" & UtilsProfissional.FazTexto(diretorTurma) & "'"

                    report.Subreports(2).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P077'"
                    report.Subreports(2).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
                    report.Subreports(2).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
                    ' A Boolean concatenated with "" becomes True or False unquoted, so the
                    ' formula gets a boolean rather than a string.
                    report.Subreports(2).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""

                    ' Doc exports Word and Xls exports Excel. Every other value, including an
                    ' unset one, exports PDF.
                    Select Case _tipo
                        Case InovarMais.Core.Shared.DownloadContentType.Doc
                            _ListaPDF.Add(report.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.WordForWindows))
                        Case InovarMais.Core.Shared.DownloadContentType.Xls
                            _ListaPDF.Add(report.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.Excel))
                        Case Else
                            _ListaPDF.Add(report.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat))
                    End Select
                End Using


            Next

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            SetAsyncTaskAsFinished()
        End Try

    End Sub

    ''' <summary>
    ''' Completion step of the async task. It reports the error if any, warns when nothing was
    ''' produced, and otherwise delivers the output according to _send and _tipo.
    ''' </summary>
    Private Sub MostrarPDFGerado()
        ' Exits before the wait cursor is set, so the cursor needs no reset on this path.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        If _ListaPDF.Count = 0 Then
            MyMsg.W("Não existem dados para imprimir.", "Impressões")

        Else
            ' Word and Excel streams are zipped into one archive, each entry given the extension.
            ' PDF streams are merged into a single PDF.
            If Me._send Then
                Select Case _tipo
                    Case InovarMais.Core.Shared.DownloadContentType.Doc
                        SendFile(Zip.CompressStreamsToByteArray(_ListaPDF, ".doc"), "Horario_Turma.zip", InovarMais.Core.Shared.DownloadContentType.Zip)
                    Case InovarMais.Core.Shared.DownloadContentType.Xls
                        SendFile(Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"), "Horario_Turma.zip", InovarMais.Core.Shared.DownloadContentType.Zip)
                    Case Else
                        SendFile(Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "Horario_Turma.pdf", InovarMais.Core.Shared.DownloadContentType.Pdf)
                End Select

            Else
                ' Same packaging as the download path, but the bus message carries the session,
                ' the bytes, the base file name and the extension separately.
                Select Case _tipo
                    Case InovarMais.Core.Shared.DownloadContentType.Doc
                        Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(SessionId, Zip.CompressStreamsToByteArray(_ListaPDF, ".doc"), "Horario_Turma", ".zip", InovarMais.Core.Shared.DownloadContentType.Zip)) 'SessionID, PDF, nome do ficheiro
                    Case InovarMais.Core.Shared.DownloadContentType.Xls
                        Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(SessionId, Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"), "Horario_Turma", ".zip", InovarMais.Core.Shared.DownloadContentType.Zip)) 'SessionID, PDF, nome do ficheiro
                    Case Else
                        Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(SessionId, Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "Horario_Turma", ".pdf", InovarMais.Core.Shared.DownloadContentType.Pdf)) 'SessionID, PDF, nome do ficheiro
                End Select

            End If
        End If

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds the timetable data as typed objects for the EB067_HLT_PR formula. It uses school 1
    ''' and configuration 1. Period 1 start, period 3 end and lesson minutes come from the
    ''' AnoLectivo row whose Ano equals anoLetivo, not from a session.
    ''' </summary>
    Public Shared Function GetDados(classID As Integer, DataHorario As DateTime, AnoLectivoTexto As String, anoLetivo As Integer, IncluirNomeReduzidoDocenteHorario As Boolean) As Dados
        Dim serviceImpressoes As InovarProfissionalDAL.DAL.ImpressoesService = New InovarProfissionalDAL.DAL.ImpressoesService 'P077
        Dim serviceUtil As InovarProfissionalDAL.DAL.UtilService = New InovarProfissionalDAL.DAL.UtilService
        Dim serviceTurma As InovarProfissionalDAL.DAL.TurmaService = New InovarProfissionalDAL.DAL.TurmaService

        Dim umaDataDaSemana = DataHorario.Date
        Dim datasDaSemana = serviceUtil.DaDatasSemana(umaDataDaSemana, True)

        Dim anoLetivoTmp As New InovarProfissionalDAL.DAL.AnoLectivo(InovarProfissionalDAL.DAL.AnoLectivo.Columns.Ano, anoLetivo)
        Dim cfg As New InovarProfissionalDAL.DAL.Configuracao(1)
        Dim turmaTmp As New InovarProfissionalDAL.DAL.Turma(classID)
        ' IncluirNomeReduzidoDocenteHorario fills the parameter that Print fills with the Ixtalor
        ' flag.
        Dim dadosHorario = serviceImpressoes.ImprimirMapa077(1, classID, datasDaSemana, anoLetivoTmp.P1DataInicio, anoLetivoTmp.P3DataFim, cfg.SumariosPorHoraInicioFim, IncluirNomeReduzidoDocenteHorario)
        ' The first column is renamed to Horas, the key the loop below uses to match rows to typed
        ' entries.
        dadosHorario.Columns(0).ColumnName = "Horas"

        Dim listaHorario = New List(Of Relatorios.Common.SubHorario.Dados)

        Dim tipoRel As New Relatorios.Common.SubHorario.Tipo

        Dim rp As Relatorios.Alunos.EB067_HLT_PR.Formula = New Relatorios.Alunos.EB067_HLT_PR.Formula

        Dim Module_Horario_Turma_ClassDisciplinaListaAdicionada As List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma) = serviceTurma.DaListaDisciplinasTurma(classID, anoLetivoTmp.NumMinutosTempoLetivo, False)


        ' Appends each row's room to the discipline text of the typed entry with the same Horas.
        ' For example, "Math" with room "S12" becomes "Math S12". A space is appended even when
        ' the room is empty. When two rows share Horas, both rooms go to the first match.
        Dim HorarioLista As List(Of Relatorios.Common.SubHorario.DiaHorario) = dadosHorario.ToTypedList(Of Relatorios.Common.SubHorario.DiaHorario)()
        For Each item As DataRow In dadosHorario.Rows
            Dim Sala2Feira = item.Try("Sala_2Feira")
            Dim Sala3Feira = item.Try("Sala_3Feira")
            Dim Sala4Feira = item.Try("Sala_4Feira")
            Dim Sala5Feira = item.Try("Sala_5Feira")
            Dim Sala6Feira = item.Try("Sala_6Feira")
            ' SalaSexta reads Sala_Sabado and feeds Disciplina_Sabado.
            Dim SalaSexta = item.Try("Sala_Sabado")
            Dim Horas As String = item.Try("Horas")
            Dim diaHorario As Relatorios.Common.SubHorario.DiaHorario = (From x As Relatorios.Common.SubHorario.DiaHorario In HorarioLista
                                                                         Where x.Horas = Horas).FirstOrDefault
            diaHorario.Disciplina_2feira &= " " & Sala2Feira
            diaHorario.Disciplina_3feira &= " " & Sala3Feira
            diaHorario.Disciplina_4feira &= " " & Sala4Feira
            diaHorario.Disciplina_5feira &= " " & Sala5Feira
            diaHorario.Disciplina_6feira &= " " & Sala6Feira
            diaHorario.Disciplina_Sabado &= " " & SalaSexta
        Next

        Dim listaProfesDisciSub As New List(Of Relatorios.Common.SubProfessoresDisciplinas.DisciplinaProfessor)

        ' Unlike GeraReport, discipline 323 is not excluded and inactive teachers are not
        ' filtered. Names are deduplicated by Nome_Professor and joined with ", ".
        For Each itemMLDC As InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma In Module_Horario_Turma_ClassDisciplinaListaAdicionada
            Dim DocentesDaDisciplinaTUMLDC As List(Of InovarProfissionalDAL.DALDTOs.DTOProfessoresDaDisciplina) = New InovarProfissionalDAL.DAL.ProfessorService().DaListaProfessoresTurmaDisciplina(itemMLDC.Pk_OfertaCurricular)
            Dim Separador = ", "
            Dim ProfessoresJuntos As String = String.Join(Separador, DocentesDaDisciplinaTUMLDC.Select(Function(x) x.Nome_Professor).Distinct())
            listaProfesDisciSub.Add(New Relatorios.Common.SubProfessoresDisciplinas.DisciplinaProfessor With {.Disciplina = itemMLDC.NomeExtenso, .Professor = ProfessoresJuntos})
        Next

        rp.Ensino = "Ensino Profissional"

        rp.AnoLetivo = AnoLectivoTexto
        Dim anoEscolar As String = ""
        ' Fk_Ano 14, 15 and 16 map to "1(10)", "2(11)" and "3(12)". Any other value leaves
        ' AnoEscolar empty.
        Select Case turmaTmp.Fk_Ano
            Case 14
                anoEscolar = "1(10)"
            Case 15
                anoEscolar = "2(11)"
            Case 16
                anoEscolar = "3(12)"
        End Select
        rp.AnoEscolar = anoEscolar
        rp.Turma = turmaTmp.Designacao
        ' Loads the director straight from the class's key, with no HasValue or IsNew check as in
        ' GeraReport.
        rp.DiretorTurma = New InovarProfissionalDAL.DALIDENT.Professor(turmaTmp.Fk_ProfessorDirectorTurma).Nome
        ' Ensino and ComFinanciamento are fixed values, not read from the class.
        rp.ComFinanciamento = True

        rp.Horario = HorarioLista
        rp.ProfessoresDisciplinas = listaProfesDisciSub

        Return New Dados With {
            .TipoRelatorio = tipoRel,
            .DadosReport = rp}
    End Function

    ''' <summary>
    ''' Return type of GetDados. It pairs a default-constructed SubHorario.Tipo with the filled
    ''' formula object.
    ''' </summary>
    Public Class Dados
        ''' <remarks>Valor a passar para o sub report SubHorario</remarks>
        Public Property TipoRelatorio As Relatorios.Common.SubHorario.Tipo

        ''' <remarks>Dados do Sub report SubHorario</remarks>
        Public Property DadosReport As Relatorios.Alunos.EB067_HLT_PR.Formula

    End Class

End Class
