' Builds the interim-assessment grade sheet for one or several classes, as a report button. A
' click checks that a class is selected and opens an options dialog. The chosen options then go to
' an async task that builds pages and publishes the result. For each class, the disciplines are
' split into groups of 16, and each group becomes one page in one of two layouts. Classes whose
' data table comes back empty are gathered in erroList and reported after publishing. The
' session's Report.FK_Turma is overwritten class by class, and every page builder reads the
' current class from it.
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico
Imports Relatorios.Alunos

Public Class EB031a
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Whether the result is sent. It defaults to True, Print(send) replaces it before the
    ''' interactive flow starts, and PrintIt passes it to Publish.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Filled only in PrintIt, through the backing field _PDF, from Publish's return value.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    ''' <summary>
    ''' Names of classes (year name followed by designation) that produced no rows. It is shared by
    ''' the page builders and PrintIt, so it must be reset at the start of each run.
    ''' </summary>
    Dim erroList As New List(Of String)

    Public Sub New()
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB031a")
        ButtonToolTip = "Pauta de Avaliação (Avaliações Intercalares)"
        ' The click goes to the parameterless Print, which validates the selection and opens the
        ' options dialog.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    ''' <summary>
    ''' Derived from ButtonText and used as the title of every page built below.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property
    ''' <summary>
    ''' Lets a caller choose whether to send before going through the same dialog-driven path as a
    ''' click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Secundario, NivelEnsino.TEIP, NivelEnsino.Profissional, NivelEnsino.ProfissionalEspecifico, NivelEnsino.Pos_Secundario}
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value is first added as False, so every enum member is
            ' present as a key; only Turma and Turmas are then switched on.
            For Each i As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                data(i) = False
            Next
            data(ReportDataNeeded.Turma) = True
            data(ReportDataNeeded.Turmas) = True
            Return data
        End Get
    End Property


    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(MyBase.SessionId))
        Dim mySession As SessionHelper = SessionHelper.GetFromSession()

        ' One of the two selections is required: a single class (FK_Turma nonzero) or a list in
        ' Turmas. Otherwise a warning is shown and the dialog is never opened.
        If mySession.Report.FK_Turma = 0 AndAlso mySession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        ' The first option depends on the school's setup for the current year:
        ' MomentosIntercalares with semesters, Periodo otherwise. Only ComAverbamento receives an
        ' argument (True).
        PrePrint.Open(AddressOf Print,
                      {If(Vars.SingularCases.EscolaUsaSemestres(mySession.AnoLectivo.Inteiro), Tuple.Create(PrePrint.Opcao.MomentosIntercalares, New Object() {}), Tuple.Create(PrePrint.Opcao.Periodo, New Object() {})),
                       Tuple.Create(PrePrint.Opcao.Estatistica, New Object() {}),
                       Tuple.Create(PrePrint.Opcao.Trancado, New Object() {}),
                       Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}),
                       Tuple.Create(PrePrint.Opcao.FormatoNomeAluno, New Object() {}),
                       Tuple.Create(PrePrint.Opcao.ComAverbamento, New Object() {True}),
                       Tuple.Create(PrePrint.Opcao.MostraFaltas, New Object() {})})
    End Sub
    ''' <summary>
    ''' Dialog callback. The chosen options are wrapped in MyData so that the build step and the
    ''' publish step share one object.
    ''' </summary>
    Private Sub Print(param As PrePrintDTO)
        Dim data As New MyData With {.Config = param}
        Dim at As New ASyncTask(300, "", Nothing)
        ' StartASyncPrint builds the pages and PrintIt publishes, both receiving the same MyData
        ' instance.
        at.Run(AddressOf StartASyncPrint, data, AddressOf PrintIt, data)
    End Sub
    Private Sub StartASyncPrint(param As Object)
        Dim dto As MyData = param
        ' Cleared here so that class names from an earlier run do not reach this run's message.
        erroList = New List(Of String)

        ' With several classes, FK_Turma is set to each key in turn before building, because all
        ' the builders read the class from the session. After the loop it holds the last key.
        If dto.MySession.Report.Turmas.Count > 0 Then
            For Each dr In dto.MySession.Report.Turmas
                dto.MySession.Report.FK_Turma = dr.Key
                ImprimeMapa031(dto)
            Next
        Else
            ImprimeMapa031(dto)
        End If
    End Sub
    Private Sub PrintIt(param As Object)
        Dim dto As MyData = param
        Dim erroMsg As String = ""
        ' The wording depends on the mode. Several classes list the failed names one per line; a
        ' single class gets a fixed sentence.
        If erroList.Count > 0 Then
            If dto.MySession.Report.Turmas.Count > 0 Then
                erroMsg = "Não foi possivel gerar o documento para algumas turmas, por as datas intercalares não estarem definidas." & vbCrLf &
                      "Turma(s):" & vbCrLf &
                      String.Join(vbCrLf, erroList)
            Else
                erroMsg = "Não foi possivel gerar o documento, por a data intercalar não estar definida."
            End If
        End If
        ' Publish runs in both modes, with the possibly empty message. Only the multi-class mode
        ' also shows the message as a warning, and only when some class failed.
        If dto.MySession.Report.Turmas.Count > 0 Then
            _PDF = Publish(_send, dto.Config, erroMsg)
            If erroList.Any Then
                MyMsg.W(erroMsg)
                Exit Sub
            End If
        Else
            _PDF = Publish(_send, dto.Config, erroMsg)
        End If
    End Sub
    ''' <summary>
    ''' Splits one class's disciplines into pages of 16 columns.
    ''' </summary>
    Private Sub ImprimeMapa031(dto As MyData)
        Dim lAllDisciplinas = (New TurmaServiceNovoLayout).DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.MySession.Report.FK_Turma, True).ToStack()
        For Each item In lAllDisciplinas
            ' Abbreviations are normalised before they become column headers.
            item.Abreviatura = UtilService.RemoveEspacosDisciplina(item.Abreviatura)
        Next
        ' The / operator gives a Double, so Ceiling rounds up. For example, 35 disciplines give
        ' 2.1875, which becomes 3 iterations. With 0 disciplines nothing is built, and the class
        ' is not added to erroList.
        Dim totalPags = Math.Ceiling(lAllDisciplinas.Count / 16)
        For i = 1 To totalPags
            Dim lDisciplinas = lAllDisciplinas.Pop(16)

            ImprimeMapa031Final(lDisciplinas, dto)
        Next
    End Sub

    Private Sub ImprimeMapa031Final(lDisciplinas As IEnumerable(Of DALDTOs.DTODisciplinasTurma), dto As MyData)
        ' When MostrarCFNaPauta is True the SemFaltasTotais layout is used; when it is False the
        ' layout with a total-absences column is used.
        If dto.MyApp.Config.MostrarCFNaPauta Then
            ImprimeMapa031SemFaltasTotais(lDisciplinas, dto)
        Else
            ImprimeMapa031ComFaltasTotais(lDisciplinas, dto)
        End If

    End Sub


    Private Sub ImprimeMapa031SemFaltasTotais(lDisciplinas As IEnumerable(Of DALDTOs.DTODisciplinasTurma), dto As MyData)
        Dim TabelaBase As New DataTable
        ' A missing MomentoIntercalar means the period option was chosen; otherwise the semester
        ' listing is queried with the selected interim moment.
        If dto.Config.MomentoIntercalar Is Nothing Then
            TabelaBase = (New InovarServices.EnsinoBasico.Impressao.EB031A).Listar(dto.MySession.Report.FK_Turma, dto.Config.Periodo, lDisciplinas, dto.MyApp.Config.NumPautaTurmaProcesso, dto.MyApp.Config.TotalAulasFaltasPorPeriodo,
                                                              dto.MySession.AnoLectivo.Inteiro, dto.DaListaDatasPeriodosIntercalares(dto.MySession.Report.FK_Turma), dto.MyApp.Config.OrdenarPautaAlfabeticamente,
                                                              dto.Config.Trancado, dto.Config.FormatoNomeAluno, dto.Config.ComAverbamentos)
        Else
            TabelaBase = Semestres.Relatorios.EB031.ListarA(dto.MySession.Report.FK_Turma, lDisciplinas.ToList, dto.MyApp.Config.NumPautaTurmaProcesso, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente,
                                                               dto.Config.Trancado, dto.Config.FormatoNomeAluno, dto.Config.ComAverbamentos, dto.Config.MomentoIntercalar)
        End If
        Dim tService As New TurmaService

        ' An empty table means no page for this class. Its name is recorded for PrintIt, and this
        ' check must come before row 0 is read below.
        If TabelaBase.Rows.Count = 0 Then
            erroList.Add(tService.DaNomeAnoTurma(dto.MySession.Report.FK_Turma) & tService.DaDesignacaoTurma(dto.MySession.Report.FK_Turma))
            Exit Sub
        End If

        Dim EscolaSerV As New GLOBAL_.EscolaService

        Dim strLegenda As String

        ' Fixed abbreviations for justified/unjustified absences and final grade are put before
        ' the grade legend, which is taken from the first row like Alineas.
        strLegenda = "FJ » Faltas Justificadas; FI » Faltas Injustificadas; CF » Classificação Final; " & TabelaBase.Rows(0)("LegendaNotas")
        Dim alineas As String = TabelaBase.Rows(0)("Alineas")

        Dim nomepEriodoSemestre As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(dto.Config.MomentoIntercalar, dto.Config.Periodo)
        ' Footer titles, names and hide flags for this class, passed positionally to the report
        ' constructor.
        Dim r = dto.GetFooterDataPautaFrequencia(dto.MySession.Report.FK_Turma)
        Dim Report As New Relatorios.Alunos.EB031(NomeReduzidoRelatorio,
                                                              dto.MySession.AnoLectivo.Texto,
                                                              tService.DaNomeAnoTurma(dto.MySession.Report.FK_Turma),
                                                              EscolaSerV.DaNomeEscolaPelaTurma(dto.MySession.Report.FK_Turma),
                                                              nomepEriodoSemestre,
                                                              tService.DaDesignacaoTurma(dto.MySession.Report.FK_Turma),
                                                              strLegenda,
                                                              r.TituloSecretario, r.Secretario, r.DT, r.TituloDocente, r.NomeOrgaoGestao, r.OrgaoGestao,
                                                              dto.Config.Estatistica, False,
                                                              r.EscondeData, r.EscondeDiretor, r.EscondeDT, r.EscondeSecretario,
                                                              If(dto.Config.Trancado, "--", ""), alineas, "", dto.Config.MostraFaltasPautas, r.MostraLogoFSE)

        ' Header keys are numbered from 1. A 16-discipline page gives Disc1doCabecalho through
        ' Disc16doCabecalho, each mapped to the abbreviation at position index minus 1.
        Dim d As New Dictionary(Of String, Object)
        Dim dPosNeg As New Dictionary(Of String, Object)
        For indexDisc = 1 To lDisciplinas.Count
            d("Disc{0}doCabecalho".FormatWith(indexDisc)) = lDisciplinas(indexDisc - 1).Abreviatura
        Next
        'Estatistica
        If dto.Config.Estatistica Then

            ' Without the statistics option dPosNeg stays empty, so the percentage sub-row gets no
            ' values.
            Dim estat = Impressao.EB031.GetEstatisticaAndFillDictionary(TabelaBase, lDisciplinas, dto.MyApp.Config.MostrarCFNaPauta)
            dPosNeg = estat.DictionaryPosNeg
            Report.AddSubNivelSource(estat.DTNiveis)
        End If

        Dim uService As New GLOBAL_.UtilService
        Dim eNota As New Relatorios.Alunos.EB031.Formula.Nota
        Dim ePercentagem1 As New Relatorios.Alunos.EB031.Formula.Percentagem
        ' d goes to the header formula and dPosNeg to the percentage formula before both are
        ' attached to the report.
        uService.SetValuesOfDictionaryTo(d, eNota)
        uService.SetValuesOfDictionaryTo(dPosNeg, ePercentagem1)
        Report.AddSource(TabelaBase)
        Report.AddSubRow(ePercentagem1)
        Report.SetCabecalhoDaTabela(eNota)
        ' Called after the data source, sub-row and header have all been attached.
        Report.SetToReport()

        ' Each group of up to 16 disciplines adds one page, in the format and Excel-footer setting
        ' chosen in the dialog.
        AddPage(Report, dto.Config.Formato, dto.Config.ExcelComRodape)
    End Sub

    ''' <summary>
    ''' Same sequence as the other layout, but with a different listing service and report class.
    ''' The legend here is the table's LegendaNotas alone, without the absence and final-grade
    ''' prefix.
    ''' </summary>
    Private Sub ImprimeMapa031ComFaltasTotais(lDisciplinas As IEnumerable(Of DALDTOs.DTODisciplinasTurma), dto As MyData)

        Dim TabelaBase As New DataTable
        If dto.Config.MomentoIntercalar Is Nothing Then
            TabelaBase = (New EB031A_ComFaltasTotais).Listar(dto.MySession.Report.FK_Turma, dto.Config.Periodo, lDisciplinas, dto.MyApp.Config.NumPautaTurmaProcesso, dto.MyApp.Config.TotalAulasFaltasPorPeriodo,
                                                              dto.MySession.AnoLectivo.Inteiro, dto.DaListaDatasPeriodosIntercalares(dto.MySession.Report.FK_Turma), dto.MyApp.Config.OrdenarPautaAlfabeticamente,
                                                              dto.Config.Trancado, dto.Config.FormatoNomeAluno, dto.Config.ComAverbamentos)
        Else
            ' This semester listing receives lDisciplinas as is, while the other layout passes a
            ' List.
            TabelaBase = Semestres.Relatorios.EB031.ListarA_ComFaltasTotais(dto.MySession.Report.FK_Turma, lDisciplinas, dto.MyApp.Config.NumPautaTurmaProcesso, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente,
                                                               dto.Config.Trancado, dto.Config.FormatoNomeAluno, dto.Config.ComAverbamentos, dto.Config.MomentoIntercalar)
        End If
        Dim tService As New TurmaService

        If TabelaBase.Rows.Count = 0 Then
            erroList.Add(tService.DaNomeAnoTurma(dto.MySession.Report.FK_Turma) & tService.DaDesignacaoTurma(dto.MySession.Report.FK_Turma))
            Exit Sub
        End If

        Dim EscolaSerV As New GLOBAL_.EscolaService

        Dim strLegenda As String

        strLegenda = TabelaBase.Rows(0)("LegendaNotas")
        Dim alineas As String = TabelaBase.Rows(0)("Alineas")

        Dim r = dto.GetFooterDataPautaFrequencia(dto.MySession.Report.FK_Turma)
        Dim nomepEriodoSemestre As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(dto.Config.MomentoIntercalar, dto.Config.Periodo)
        Dim Report As New Relatorios.Alunos.EB031_ComFaltasTotaisNaPrimeiraColuna(NomeReduzidoRelatorio,
                                                          dto.MySession.AnoLectivo.Texto,
                                                          tService.DaNomeAnoTurma(dto.MySession.Report.FK_Turma),
                                                          EscolaSerV.DaNomeEscolaPelaTurma(dto.MySession.Report.FK_Turma),
                                                          nomepEriodoSemestre,
                                                          tService.DaDesignacaoTurma(dto.MySession.Report.FK_Turma),
                                                          strLegenda,
                                                          r.TituloSecretario, r.Secretario, r.DT, r.TituloDocente, r.NomeOrgaoGestao, r.OrgaoGestao,
                                                          dto.Config.Estatistica, False,
                                                          r.EscondeData, r.EscondeDiretor, r.EscondeDT, r.EscondeSecretario,
                                                          If(dto.Config.Trancado, "--", ""), alineas, "", dto.Config.MostraFaltasPautas, r.MostraLogoFSE)

        Dim d As New Dictionary(Of String, Object)
        Dim dPosNeg As New Dictionary(Of String, Object)
        For indexDisc = 1 To lDisciplinas.Count
            d("Disc{0}doCabecalho".FormatWith(indexDisc)) = lDisciplinas(indexDisc - 1).Abreviatura
        Next
        'Estatistica
        If dto.Config.Estatistica Then

            Dim estat = Impressao.EB031.GetEstatisticaAndFillDictionary(TabelaBase, lDisciplinas, dto.MyApp.Config.MostrarCFNaPauta)
            dPosNeg = estat.DictionaryPosNeg
            Report.AddSubNivelSource(estat.DTNiveis)
        End If

        Dim uService As New GLOBAL_.UtilService
        Dim eNota As New Relatorios.Alunos.EB031_ComFaltasTotaisNaPrimeiraColuna.Formula.Nota
        Dim ePercentagem1 As New Relatorios.Alunos.EB031_ComFaltasTotaisNaPrimeiraColuna.Formula.Percentagem
        uService.SetValuesOfDictionaryTo(d, eNota)
        uService.SetValuesOfDictionaryTo(dPosNeg, ePercentagem1)
        Report.AddSource(TabelaBase)
        Report.AddSubRow(ePercentagem1)
        Report.SetCabecalhoDaTabela(eNota)
        Report.SetToReport()

        AddPage(Report, dto.Config.Formato, dto.Config.ExcelComRodape)
    End Sub

    ''' <summary>
    ''' Carries the dialog choices in Config. The session, application config and footer/date
    ''' helpers used above come from the DTOReport base.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport
        Public Property Config As PrePrintDTO
        Property lNeg As List(Of String)
        Property lPos As List(Of String)
        Property lPercNeg As List(Of String)
        Property lPercPos As List(Of String)
    End Class

End Class
