' Builds a final evaluation sheet, with one page per class, for the technical-professional level.
' A click runs Print, which checks that a class is selected and opens the PrePrint format dialog.
' PrePrint calls Imprime with the chosen format. Imprime stores the format and extension in
' fields, packs the selection into a MyData, and starts an ASyncTask that runs JoinPages and is
' handed PrintIt. JoinPages calls ImprimeMapa031 and ImprimeMapa once per class, and each call
' adds one page. PrintIt then publishes the pages into the PDF bytes.
Imports System.Collections.Generic
Imports System.Linq
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarServices
Imports InovarServices.Angola
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarAlunos.Relatorios.Alunos
Imports PlanoDeTurma

Public Class AO_15F
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Set by Print(send) just before printing starts. A click calls the parameterless Print
    ''' directly, so it prints with whatever value was stored last, which is True until Print(send)
    ''' sets it.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until PrintIt stores the result of Publish, so PDF has no content before a
    ''' print finishes.
    ''' </summary>
    Private _pdf() As Byte
    ''' <summary>
    ''' Written in Imprime and read by AddPage and Publish. Imprime must therefore run before the
    ''' background work touches these fields.
    ''' </summary>
    Private _Tipo As InovarMais.Core.Shared.DownloadContentType
    Private _Extensao As String

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' The short name is the button text passed through the certification-naming helper,
            ' the same helper the constructor uses to build ButtonText.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.EnsinoTecProfissional}
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
    End Sub

    ''' <summary>
    ''' Builds a fresh map on each read in which every ReportDataNeeded value is False. Only Turma
    ''' and Turmas are then switched to True.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get

            Dim toReturn As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each Item As Object In System.[Enum].GetValues(GetType(ReportDataNeeded))
                ' The boxed enum value is turned into an Integer and then implicitly back into the
                ' enum, so it can be used as a dictionary key.
                Dim valor As ReportDataNeeded = CInt(Item)
                toReturn(valor) = False
            Next

            toReturn(ReportDataNeeded.Turma) = True
            toReturn(ReportDataNeeded.Turmas) = True

            Return toReturn
        End Get
    End Property


    ''' <summary>
    ''' Carries the user's selection into the background task. The same instance is reused for every
    ''' class: JoinPages overwrites PK_Turma before each page.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

        Public Property Periodo As Integer
        Public Property PKs_Turma As List(Of Integer)
        Public Property PK_Turma As Integer
        Public Property anoLetivo As Integer
        Public Property totalFaltas As Boolean

        Public Sub New(pksTurma As List(Of Integer), pkTurma As Integer, periodo As Integer, anoLetivo As Integer, totalFaltas As Boolean)
            Me.totalFaltas = totalFaltas

            Me.PKs_Turma = pksTurma
            Me.PK_Turma = pkTurma
            Me.Periodo = periodo
            Me.anoLetivo = anoLetivo
        End Sub

    End Class


    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO15F")
        Me.ButtonToolTip = ("Pauta de avaliação final (MAC, CPP, CT, CAP, CPE/CE, CF), sem faltas")
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        Dim mySession As SessionHelper = SessionHelper.GetFromSession

        ' Printing stops with a warning only when there is neither a single class (FK_Turma is 0)
        ' nor any entry in Turmas. This check runs before the format dialog opens.
        If mySession.Report.FK_Turma = 0 AndAlso mySession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' PrePrint is offered PDF, DOC and Excel output and no extra arguments. It calls Imprime
        ' with the options the user picks.
        PrePrint.Open(AddressOf Imprime, Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}))
    End Sub

    Private Sub Imprime(param As PrePrintDTO)
        Me._Tipo = param.Formato
        Me._Extensao = param.Extensao

        Dim session = SessionHelper.GetFromSession

        ' The class keys come from Turmas and the single class from FK_Turma. The school year is
        ' taken from the session at this moment, not when the task runs.
        Dim info As New MyData(session.Report.Turmas.Keys.ToList(), session.Report.FK_Turma, param.Periodo, session.AnoLectivo.Inteiro, ApplicationHelper.GetFromApplication.Config.TotalAulasFaltasPorPeriodo)

        Dim task = New ASyncTask(300)

        task.Run(AddressOf JoinPages, info, AddressOf Me.PrintIt)
    End Sub

    Private Sub JoinPages(param As Object)
        Dim info As MyData = param

        ' With several classes selected, each becomes its own page in the order of the Turmas
        ' keys. With none, the single FK_Turma is printed, and Print has already made sure it is
        ' not 0.
        If info.PKs_Turma.Count > 0 Then
            For Each pkTurma In info.PKs_Turma
                info.PK_Turma = pkTurma
                ImprimeMapa031(info)
            Next
        Else
            ImprimeMapa031(info)
        End If

    End Sub

    Private Sub PrintIt()
        ' Publishes every page added by ImprimeMapa, using the send flag and the chosen format and
        ' extension. The bytes are kept for the PDF property.
        _pdf = Me.Publish(Me._send, Me._Tipo, Me._Extensao)
    End Sub

    Private Sub ImprimeMapa031(dto As MyData)

        ' Spaces are removed from each discipline abbreviation before the abbreviations become the
        ' column headers in ImprimeMapa.
        Dim lDisciplinas = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True).ToStack
        For Each item In lDisciplinas
            item.Abreviatura = InovarServices.EnsinoBasico.UtilService.RemoveEspacosDisciplina(item.Abreviatura)
        Next

        ImprimeMapa(lDisciplinas, dto)

    End Sub

    ''' <summary>
    ''' Returns the students of a class keyed by FK_Aluno, and the rows of the page are built by
    ''' enumerating this dictionary. If the same FK_Aluno appears twice, the later entry replaces
    ''' the earlier one.
    ''' </summary>
    Private Function GetStudentsViewModel(idTurma As Integer, ano As Integer, periodo As Integer) As Dictionary(Of Integer, AlunoAvaliar)
        Dim lAlunosTurma = (New InovarServices.EnsinoBasico.TurmaService()).DaListaAlunosTurma(idTurma)
        Dim oConfig = New InovarDal.DALENSINOBASICO.Configuracao(1)
        ' Alphabetical ordering wins over ordering by process number. If neither setting is on,
        ' students are ordered by their order number in the class.
        If oConfig.OrdenarPautasAlfabeticamente Then
            lAlunosTurma = lAlunosTurma.OrderBy(Function(x) x.NomeAluno).ToList()
        ElseIf oConfig.NumeroNaPautaProcesso Then
            lAlunosTurma = lAlunosTurma.OrderBy(Function(x) x.NumeroProcesso).ToList()
        Else
            lAlunosTurma = lAlunosTurma.OrderBy(Function(x) x.NumeroOrdemTurma).ToList()
        End If

        Dim lAvaliarDTO = New Dictionary(Of Integer, AlunoAvaliar)()
        For Each aluno In lAlunosTurma
            ' Students whose FK_SituacaoMatricula is 9 are left out of the sheet.
            If aluno.FK_SituacaoMatricula <> 9 Then
                lAvaliarDTO(aluno.FK_Aluno) = New AvaliacaoPorAluno().GetAluno(aluno.FK_Aluno, ano, idTurma)
            End If
        Next
        Return lAvaliarDTO
    End Function

    Private Sub ImprimeMapa(lDisciplinas As IEnumerable(Of InovarServices.DALDTOs.DTODisciplinasTurma), dto As MyData)
        ' The sheet is always built for period 3. That means the ...3 grade fields are read, the
        ' third observations entry is used, and the subtitle reads "3.º Trimestre".
        Dim periodo = 3 ' Pauta Final de ano --> Pauta
        Dim lAvaliarDTO = Me.GetStudentsViewModel(dto.PK_Turma, dto.anoLetivo, periodo)
        ' A class with no listed students produces no page at all, so fewer pages than classes can
        ' result.
        If lAvaliarDTO.Count = 0 Then
            Exit Sub
        End If

        Dim bllEscola = New EscolaService()
        Dim bllTurma = New InovarServices.EnsinoBasico.TurmaService()
        Dim bllTurmaHTML = New TurmaServiceNovoLayout()
        Dim bllCalculoDeAverbamentosAngola = New CalculoDeAverbamentosAngola()

        ' Index periodo - 1 is 2, so the class's observations list needs at least three entries.
        Dim observacoes As String = bllTurmaHTML.DaListaObservacoesTurma(dto.PK_Turma)(periodo - 1)

        Dim dFooter As DTOReport.FooterDataPautaFrequencia = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)

        Dim cabecalho As New Dictionary(Of String, Object)
        ' One header key per discipline in list order. For example, three disciplines give
        ' Disc1doCabecalho, Disc2doCabecalho and Disc3doCabecalho, filled with their
        ' abbreviations.
        For i = 1 To lDisciplinas.Count
            cabecalho("Disc{0}doCabecalho".FormatWith(i)) = lDisciplinas(i - 1).Abreviatura
        Next

        Dim anoId = bllTurma.GetFKAnoDaTurma(dto.PK_Turma)
        Dim serviceUtil = New InovarServices.GLOBAL_.UtilService()
        ' This Nota is never added as a row. It only holds the header values passed to
        ' SetCabecalhoDaTabela.
        Dim nota = New Relatorios.Alunos.AN15F.Formula.Nota()
        serviceUtil.SetValuesOfDictionaryTo(cabecalho, nota)

        Dim lNotas = New List(Of Relatorios.Alunos.AN15F.Formula.Nota)()
        Dim lAverbamentos As New List(Of String)
        ' Builds one row per student, in the dictionary's order.
        For Each i In lAvaliarDTO


            Dim notaDG = New Relatorios.Alunos.AN15F.Formula.Nota()
            Dim identAluno = New InovarDal.DALIDENT.IdentAluno(i.Key)
            notaDG.Num_Matricula = identAluno.NumeroProcesso
            notaDG.Nome = identAluno.Nome

            Dim dCPP As New Dictionary(Of String, Object)
            Dim dMAC As New Dictionary(Of String, Object)
            Dim dCT As New Dictionary(Of String, Object)
            Dim dCT_MT As New Dictionary(Of String, Object)
            Dim dCF_def As New Dictionary(Of String, Object)
            Dim dCPE_def As New Dictionary(Of String, Object)


            For n = 1 To lDisciplinas.Count
                Dim disciplina = lDisciplinas(n - 1)
                ' Find gives Nothing when the student has no evaluation for this discipline, and
                ' the cells then stay empty strings.
                Dim disciplinaAvaliar = i.Value.Disciplinas.Find(Function(x) x.DisciplinaId = disciplina.PK_Disciplina)

                Dim CPP As String = ""
                Dim MAC As String = ""
                Dim CT As String = ""
                Dim CAP As String = ""
                Dim CPE As String = ""
                Dim CF As String = ""

                If disciplinaAvaliar IsNot Nothing Then
                    CPP = disciplinaAvaliar.CPP3
                    MAC = disciplinaAvaliar.MAC3
                    CT = disciplinaAvaliar.CT3
                    CAP = disciplinaAvaliar.CAP3
                    CPE = disciplinaAvaliar.CPE3
                    CF = disciplinaAvaliar.CF3
                End If
                ' CT is always the real value. For students flagged CEIOuNEE, the CPE, CF, CPP,
                ' MAC and CAP cells are replaced by "-".
                dCT("CT{0}".FormatWith(n)) = CT
                If i.Value.CEIOuNEE Then
                    dCPE_def("CPE{0}".FormatWith(n)) = "-"
                    dCF_def("CF{0}".FormatWith(n)) = "-"

                    dCPP("CPP{0}".FormatWith(n)) = "-"
                    dMAC("MAC{0}".FormatWith(n)) = "-"
                    dMAC("CAP{0}".FormatWith(n)) = "-"
                Else

                    dCPE_def("CPE{0}".FormatWith(n)) = CPE
                    dCF_def("CF{0}".FormatWith(n)) = CF

                    dCPP("CPP{0}".FormatWith(n)) = CPP
                    dMAC("MAC{0}".FormatWith(n)) = MAC
                    dMAC("CAP{0}".FormatWith(n)) = CAP
                End If

            Next

            ' Each dictionary's keys are applied to the row object by name. For example, with n =
            ' 2 the row receives CPP2, CT2, MAC2, CAP2, CF2 and CPE2.
            serviceUtil.SetValuesOfDictionaryTo(dCPP, notaDG)
            serviceUtil.SetValuesOfDictionaryTo(dCT, notaDG)
            serviceUtil.SetValuesOfDictionaryTo(dMAC, notaDG)
            serviceUtil.SetValuesOfDictionaryTo(dCF_def, notaDG)
            serviceUtil.SetValuesOfDictionaryTo(dCPE_def, notaDG)
            serviceUtil.SetValuesOfDictionaryTo(dCT_MT, notaDG)

            'AVERBAMENTOS
            Dim averb = bllCalculoDeAverbamentosAngola.GetAverbamento(i.Value.MatriculaId, dto.PK_Turma, periodo, Nothing)
            ' For b and c the enum description is shown in the row, and no legend line is added.
            If averb.IsIn(AverbAngola.b, AverbAngola.c) Then
                notaDG.Averbamentos = averb.GetDescription
            Else
                Dim linhaAverb As String = ""

                ' The remaining known cases put a letter code in the row and a matching legend
                ' line in lAverbamentos. Any other value shows its description without a legend
                ' line.
                Select Case averb
                    Case AverbAngola.NaoConcluiuACMF
                        notaDG.Averbamentos = "a)"
                        linhaAverb = "a) - Aluno com currículo Alternativo (Decreto-Presidencial 20_2011)"

                    Case AverbAngola.AltaDoenca
                        notaDG.Averbamentos = "b)"
                        linhaAverb = "b) - A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa"
                    Case AverbAngola.DataAdmissao
                        notaDG.Averbamentos = "c)"
                        linhaAverb = "c) - A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa"
                    Case AverbAngola.TransferidoDuranteTrimestre
                        notaDG.Averbamentos = "d)"
                        linhaAverb = "d) - Transferido"

                    Case AverbAngola.NaoEstevePresente
                        notaDG.Averbamentos = "e)"
                        linhaAverb = AverbAngola.NaoEstevePresente.GetDescription
                    Case AverbAngola.NecessidadesEducativasEspecificas
                        notaDG.Averbamentos = "f)"
                        linhaAverb = AverbAngola.NecessidadesEducativasEspecificas.GetDescription
                    Case Else
                        notaDG.Averbamentos = averb.GetDescription
                End Select
                ' Each legend line is kept once, in the order it first appears across all
                ' students. The lines are later joined with "; " for the report.
                If linhaAverb <> "" AndAlso Not lAverbamentos.Contains(linhaAverb) Then
                    lAverbamentos.Add(linhaAverb)
                End If

            End If
            'INATIVOS
            If i.Value.SituacaoId = 2 Then
                notaDG.Averbamentos = "Anulou Matricula (" + CStr(i.Value.DataSituacao.To_ddmmyyyy_ZeroPadded) + ")"
            End If
            If i.Value.SituacaoId = 3 Then
                notaDG.Averbamentos = "Transferido (" + CStr(i.Value.DataSituacao.To_ddmmyyyy_ZeroPadded) + ")"
            End If
            If i.Value.SituacaoId = 4 Then
                notaDG.Averbamentos = "Excluido por Faltas (" + CStr(i.Value.DataSituacao.To_ddmmyyyy_ZeroPadded) + ")"
            End If
            If i.Value.SituacaoId = 7 Then
                notaDG.Averbamentos = "Mudou de Turma (" + CStr(i.Value.DataSituacao.To_ddmmyyyy_ZeroPadded) + ")"
            End If
            If i.Value.SituacaoId = 9 Then
                notaDG.Averbamentos = "Assistente (" + CStr(i.Value.DataSituacao.To_ddmmyyyy_ZeroPadded) + ")"
            End If

            lNotas.Add(notaDG)
        Next

        ' One page per class: the names come from the class and school services, and the footer
        ' comes from dFooter. The final flag is True only when the class year is PRE, J1 or J2.
        Dim relatorio = New Relatorios.Alunos.AN15F(Me.NomeReduzidoRelatorio,
                                                    dto.MySession.AnoLectivo.Texto,
                                                    bllTurma.DaNomeAnoTurma(dto.PK_Turma),
                                                    bllEscola.DaNomeEscolaPelaTurma(dto.PK_Turma),
                                                    periodo.ToString() & ".º Trimestre",
                                                    bllTurma.DaDesignacaoTurma(dto.PK_Turma),
                                                    "MAC - Média da avaliação contínua; CPP - Classificação da prova do professor; CT - Classificação do trimestre; CAP - Classificação final atribuída pelo professor; CPE/CE – Classificação da prova de escola/classificação de exame; CF – Classificação final",
                                                    dFooter.TituloSecretario,
                                                    dFooter.Secretario,
                                                    dFooter.DT,
                                                    dFooter.TituloDocente,
                                                    dFooter.NomeOrgaoGestao,
                                                    dFooter.OrgaoGestao,
                                                    dFooter.EscondeData,
                                                    dFooter.EscondeDiretor,
                                                    dFooter.EscondeDT,
                                                    dFooter.EscondeSecretario,
                                                    "",
                                                    String.Join("; ", lAverbamentos),
                                                    observacoes,
                                                    "PAUTA DE AVALIAÇÃO",
                                                    anoId.IsIn(DTurma.PRE, DTurma.J1, DTurma.J2))

        ' Rows are added first, then the header values from nota are applied, and then SetToReport
        ' is called.
        relatorio.AddRows(lNotas)
        relatorio.SetCabecalhoDaTabela(nota)

        relatorio.SetToReport()

        ' Adds the page in the format chosen in the PrePrint dialog, which Imprime stored in
        ' _Tipo.
        Me.AddPage(relatorio, Me._Tipo)

    End Sub

End Class
