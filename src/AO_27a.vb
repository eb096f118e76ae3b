' Builds a class grade sheet ("pauta") with absence counts as a Telerik report, one page per
' selected class, exported as PDF, DOC or Excel. A click first checks that at least one class is
' selected, then opens the PrePrint options dialog. Imprime then packs the session selection into
' a MyData and runs JoinPages on an ASyncTask, adding one page per class, and PrintIt runs as the
' callback to publish the pages. The fields _send, _Tipo, _Extensao and _pdf carry state between
' these steps, so they must be set before the task starts and read only after its callback.
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.Angola
Imports InovarDal.DALENSINOBASICO
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Shared
Imports Configuracao = InovarDal.DALENSINOBASICO.Configuracao

''' <summary>
''' Report button that also exposes its metadata and its last generated output through
''' IAmReportButton.
''' </summary>
Public Class AO_27a
    Inherits ButtonTelerik
    Implements IAmReportButton


#Region "IReportButton"

    ''' <summary>
    ''' Returns the tooltip set in the constructor, "Pauta C EJ (com faltas)".
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Built from ButtonText through PrintHelper, and GetRelatorio passes it as the report's name.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.EnsinoBasico}
        End Get
    End Property

    ''' <summary>
    ''' Starts as True, so a plain click publishes with send True. After Print(False) the flag stays
    ''' False for later clicks, because only Print(send) ever changes it.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Stores the flag and then follows the same path as a click. _pdf is set only in PrintIt, the
    ''' task callback, so until that runs PDF still returns Nothing or the previous result.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value is first set to False so the dictionary has a key for each one.
    ''' Only Turma and Turmas are then enabled, matching the check in Print, which accepts either of
    ''' them.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim myNeededData = New Dictionary(Of ReportDataNeeded, Boolean)()
            For Each foo As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                myNeededData(foo) = False
            Next
            myNeededData(ReportDataNeeded.Turma) = True
            myNeededData(ReportDataNeeded.Turmas) = True
            Return myNeededData
        End Get
    End Property

#End Region

#Region "Ctor"
    ''' <summary>
    ''' Wires the click to the parameterless Print, so clicks never touch _send.
    ''' </summary>
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO27a")
        ButtonToolTip = "Pauta C EJ (com faltas)"
        SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region

    ''' <summary>
    ''' The click message is published before validation, so it is sent even when no class is
    ''' selected. A report needs either a nonzero FK_Turma or at least one entry in Turmas;
    ''' otherwise a warning is shown and no dialog opens. The dialog offers only the PDF_DOC_Excel
    ''' option, with no extra arguments, and calls Imprime with the user's choice.
    ''' </summary>
    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))

        Dim MyHelper = SessionHelper.GetFromSession()

        If MyHelper.Report.FK_Turma = 0 AndAlso MyHelper.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        PrePrint.Open(AddressOf Imprime, New Tuple(Of PrePrint.Opcao, Object())() {Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC_Excel, New Object() {})})
    End Sub

    Private _Tipo As DownloadContentType
    Private _Extensao As String
    ''' <summary>
    ''' Format and extension are kept in fields because AddPage in ImprimeMapa and Publish in
    ''' PrintIt both read them later, on the task path. The period is forced to 3 whatever the
    ''' dialog returned, so the scoring Select Case and the observations lookup in GetRelatorio
    ''' (index 2) always see period 3.
    ''' </summary>
    Private Sub Imprime(param As PrePrintDTO)
        _Tipo = param.Formato
        _Extensao = param.Extensao
        param.Periodo = 3

        Dim MyHelper = SessionHelper.GetFromSession()

        ' The Turmas keys become the class list and FK_Turma the single class. The configuration's
        ' TotalAulasFaltasPorPeriodo flag becomes totalFaltas, which decides how the absence
        ' columns are summed.
        Dim MyInput = New MyData(MyHelper.Report.Turmas.Keys.ToList(), MyHelper.Report.FK_Turma, param.Periodo, MyHelper.AnoLectivo.Inteiro, ApplicationHelper.GetFromApplication().Config.TotalAulasFaltasPorPeriodo)

        Call New ASyncTask(300, "", Nothing).Run(AddressOf JoinPages, MyInput, AddressOf PrintIt)
    End Sub

    ''' <summary>
    ''' With a list, the same MyData is reused and its PK_Turma is overwritten before each page, so
    ''' every downstream method reads the current class from dto. For example, Turmas keys {5, 8}
    ''' give a page for class 5 and then one for class 8. FK_Turma is used only when the list is
    ''' empty, and it is ignored whenever the list has entries.
    ''' </summary>
    Private Sub JoinPages(obj As Object)
        Dim param = DirectCast(obj, MyData)

        If param.PKs_Turma.Count > 0 Then

            For Each Turma As Integer In param.PKs_Turma
                param.PK_Turma = Turma
                Me.ImprimeMapa031(param)
            Next

        Else

            ImprimeMapa031(param)

        End If

    End Sub

    ''' <summary>
    ''' Publishes every page added by AddPage during JoinPages and keeps the resulting bytes for the
    ''' PDF property.
    ''' </summary>
    Private Sub PrintIt()
        _pdf = Publish(_send, _Tipo, _Extensao, "", False)
    End Sub

    ''' <summary>
    ''' Spaces are removed from each discipline abbreviation before it becomes a column label. The
    ''' order of myList fixes column positions 1..n, and the header and every row use those same
    ''' positions.
    ''' </summary>
    Private Sub ImprimeMapa031(dto As MyData)

        Dim aux = New TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True).ToStack()
        Dim myList = New List(Of DALDTOs.DTODisciplinasTurma)

        For Each disciplinasTurma In aux
            disciplinasTurma.Abreviatura = UtilService.RemoveEspacosDisciplina(disciplinasTurma.Abreviatura)
            myList.Add(disciplinasTurma)
        Next

        ImprimeMapa(myList, dto)
    End Sub

    ''' <summary>
    ''' Student order follows the school configuration (Configuracao(1)): alphabetical when
    ''' OrdenarPautasAlfabeticamente is set, else by process number when NumeroNaPautaProcesso is
    ''' set, else by order number in the class. The result is keyed by FK_Aluno, so a repeated
    ''' student keeps only the last entry. The periodo parameter is not read here.
    ''' </summary>
    Private Function GetStudentsViewModel(idTurma As Integer, ano As Integer, periodo As Integer) As Dictionary(Of Integer, AlunoAvaliar)
        Dim lAlunos = New TurmaService().DaListaAlunosTurma(idTurma)

        Dim escola = New Configuracao(1)

        If escola.OrdenarPautasAlfabeticamente Then
            lAlunos = lAlunos.OrderBy(Function(x) x.NomeAluno).ToList()
        Else
            If escola.NumeroNaPautaProcesso Then
                lAlunos = lAlunos.OrderBy(Function(x) x.NumeroProcesso).ToList()
            Else
                lAlunos = lAlunos.OrderBy(Function(x) x.NumeroOrdemTurma).ToList()
            End If
        End If

        Dim alunosPorAvaliar As Dictionary(Of Integer, AlunoAvaliar) = New Dictionary(Of Integer, AlunoAvaliar)()

        For Each oAluno In lAlunos
            If oAluno.FK_SituacaoMatricula <> 9 Then 'Add não assistentes
                alunosPorAvaliar(oAluno.FK_Aluno) = New AvaliacaoPorAluno().GetAluno(oAluno.FK_Aluno, ano, idTurma)
            End If
        Next

        Return alunosPorAvaliar
    End Function

    ''' <summary>
    ''' Returns before AddPage when the class has no student to evaluate, so such a class adds no
    ''' page. Header keys are numbered from 1: disciplines [MAT, LP] give Disc1doCabecalho = "MAT"
    ''' and Disc2doCabecalho = "LP", which SetValuesOfDictionaryTo copies onto the header Nota.
    ''' </summary>
    Private Sub ImprimeMapa(lDisciplinas As IEnumerable(Of DTODisciplinasTurma), dto As MyData)
        Dim bigData = GetStudentsViewModel(dto.PK_Turma, dto.anoLetivo, dto.Periodo)
        If bigData.Count = 0 Then Return

        Dim headerDictionary = New Dictionary(Of String, Object)
        For index = 1 To lDisciplinas.Count
            headerDictionary("Disc{0}doCabecalho".FormatWith(index)) = lDisciplinas(index - 1).Abreviatura
        Next

        Dim utils = New GLOBAL_.UtilService()
        Dim header = New Relatorios.Alunos.AN27.Formula.Nota()
        utils.SetValuesOfDictionaryTo(headerDictionary, header)

        ' Filled ByRef by GetDadoParaRelatorio with the footnotes actually used, then joined into
        ' the report by GetRelatorio.
        Dim legenda As List(Of String) = New List(Of String)()

        Dim data As List(Of Relatorios.Alunos.AN27.Formula.Nota) = GetDadoParaRelatorio(bigData, lDisciplinas, dto, legenda)

        Dim rt As Telerik.Reporting.Report = GetRelatorio(dto, header, data, legenda)

        AddPage(rt, _Tipo, False)

    End Sub

    ''' <summary>
    ''' Builds one Nota row per student in bigData. Each per-discipline value goes into a dictionary
    ''' keyed by column name plus position, and the dictionaries are copied onto the row at the end.
    ''' </summary>
    Private Function GetDadoParaRelatorio(bigData As Dictionary(Of Integer, AlunoAvaliar), lDisciplinas As IEnumerable(Of DTODisciplinasTurma), dto As MyData, ByRef legenda As List(Of String)) As List(Of Relatorios.Alunos.AN27.Formula.Nota)
        Dim l As List(Of Relatorios.Alunos.AN27.Formula.Nota) = New List(Of Relatorios.Alunos.AN27.Formula.Nota)()
        Dim utils = New GLOBAL_.UtilService()
        Dim averbService = New CalculoDeAverbamentosAngola()

        Dim ProcessosENomes As Dictionary(Of Integer, Tuple(Of Integer, String)) = UtilService.HashProcessosENomesAlunos(bigData.Keys)

        For Each key_value As KeyValuePair(Of Integer, AlunoAvaliar) In bigData
            Dim n As Relatorios.Alunos.AN27.Formula.Nota = New Relatorios.Alunos.AN27.Formula.Nota()

            ' A student missing from the process/name lookup gets process "0" and an empty name
            ' instead of failing.
            Dim ProcessoENome = ProcessosENomes.Try(key_value.Key, Tuple.Create(0, ""))
            n.Num_Matricula = ProcessoENome.Item1.ToString()
            n.Nome = ProcessoENome.Item2

            Dim CPPdictionary = New Dictionary(Of String, Object)()
            Dim MACdictionary = New Dictionary(Of String, Object)()
            Dim CRdictionary = New Dictionary(Of String, Object)()

            Dim CAPdictionary = New Dictionary(Of String, Object)()
            Dim FIdictionary = New Dictionary(Of String, Object)()
            Dim FTdictionary = New Dictionary(Of String, Object)()

            Dim CPEdictionary = New Dictionary(Of String, Object)()
            Dim CFdictionary = New Dictionary(Of String, Object)()

            ' Positions match the header loop in ImprimeMapa. If the student has no record for a
            ' discipline, the column shows 0 for CPP, MAC and both absence counts and empty text
            ' for CR, CAP, CPE and CF.
            For index = 1 To lDisciplinas.Count
                Dim disciplinaTurma = lDisciplinas(index - 1)


                Dim oDisciplina As DisciplinaAvaliar = key_value.Value.Disciplinas.Find(Function(x) x.DisciplinaId = disciplinaTurma.PK_Disciplina)

                Dim CPP As Double = 0
                Dim MAC As Double = 0

                Dim CR As String = ""

                Dim CAP As String = ""
                Dim CPE As String = ""
                Dim CF As String = ""


                Dim FI As Integer = 0
                Dim FT As Integer = 0

                If oDisciplina IsNot Nothing Then

                    Dim periodo = dto.Periodo

                    Select Case periodo
                        Case 3

                            ' Scores are rounded to two decimals with midpoints away from zero,
                            ' for example 10.125 becomes 10.13.
                            CPP = Math.Round(Utils.CDouble(oDisciplina.CPP3), 2, MidpointRounding.AwayFromZero)
                            MAC = Math.Round(Utils.CDouble(oDisciplina.MAC3), 2, MidpointRounding.AwayFromZero)
                            CR = oDisciplina.CR3
                            CAP = Math.Round(Utils.CDouble(oDisciplina.CAP3), 2, MidpointRounding.AwayFromZero).ToString()
                            CPE = Math.Round(Utils.CDouble(oDisciplina.CPE3), 2, MidpointRounding.AwayFromZero).ToString()
                            CF = Math.Round(Utils.CDouble(oDisciplina.CF3), 2, MidpointRounding.AwayFromZero).ToString()

                            ' A non-numeric CT3 value replaces the numeric final classification as
                            ' text.
                            If Not IsNumeric(oDisciplina.CT3) Then
                                CF = oDisciplina.CT3
                            End If

                            FI = oDisciplina.FJ3 + oDisciplina.FI3 'Faltas do 2 periodo ja vem acumuladas
                            FT = oDisciplina.FI3 'Injustificadas do 2 periodo ja vem acumuladas

                    End Select

                    ' When totalFaltas is False, the period-3 values are replaced by sums over all
                    ' three periods. For example, FJ = 1, 0, 2 and FI = 3, 1, 0 give FI = 7
                    ' (justified plus unjustified) and FT = 4 (unjustified only).
                    If Not dto.totalFaltas Then
                        FI = oDisciplina.FJ1 + oDisciplina.FJ2 + oDisciplina.FJ3 + oDisciplina.FI1 + oDisciplina.FI2 + oDisciplina.FI3
                        FT = oDisciplina.FI1 + oDisciplina.FI2 + oDisciplina.FI3
                    End If

                End If

                ' The FI column receives FT, the unjustified count, and the FT column receives FI,
                ' the combined count.
                FIdictionary("FI{0}".FormatWith(index)) = FT.ToString() 'isto esta certo
                FTdictionary("FT{0}".FormatWith(index)) = FI.ToString()

                ' For CEIOuNEE students every grade column shows "-", while the absence columns
                ' keep their counts.
                If key_value.Value.CEIOuNEE Then
                    CPPdictionary("CPP{0}".FormatWith(index)) = "-"
                    MACdictionary("MAC{0}".FormatWith(index)) = "-"
                    CAPdictionary("CAP{0}".FormatWith(index)) = "-"
                    CPEdictionary("CPE{0}".FormatWith(index)) = "-"
                    CFdictionary("CF{0}".FormatWith(index)) = "-"
                    CRdictionary("CR{0}".FormatWith(index)) = "-"
                Else
                    CPPdictionary("CPP{0}".FormatWith(index)) = CPP.ToString()
                    MACdictionary("MAC{0}".FormatWith(index)) = MAC.ToString()
                    CAPdictionary("CAP{0}".FormatWith(index)) = CAP
                    CPEdictionary("CPE{0}".FormatWith(index)) = CPE
                    CFdictionary("CF{0}".FormatWith(index)) = CF
                    CRdictionary("CR{0}".FormatWith(index)) = CR
                End If

            Next

            utils.SetValuesOfDictionaryTo(CPPdictionary, n)
            utils.SetValuesOfDictionaryTo(CRdictionary, n)
            utils.SetValuesOfDictionaryTo(MACdictionary, n)

            utils.SetValuesOfDictionaryTo(FTdictionary, n)
            utils.SetValuesOfDictionaryTo(FIdictionary, n)

            utils.SetValuesOfDictionaryTo(CAPdictionary, n)
            utils.SetValuesOfDictionaryTo(CPEdictionary, n)
            utils.SetValuesOfDictionaryTo(CFdictionary, n)

            ' Looks up the student's annotation for this enrollment, class and period, with the
            ' period cast to MomentoAverbamento.
            Dim aver = averbService.GetAverbamento(key_value.Value.MatriculaId, dto.PK_Turma, CType(dto.Periodo, MomentoAverbamento), CType(0, AverbAngola))

            ' These two annotations print their description directly and add nothing to the
            ' legend.
            If CInt(aver).IsIn({CInt(AverbAngola.TransferidoComNecessidadesEducativasEspeciais), CInt(AverbAngola.NCEE)}) Then
                n.Averbamentos = aver.GetDescription()
            Else
                Dim legend As String = ""
                ' Most annotations are replaced by a letter mark (a) to f)) whose full text goes
                ' into the shared legend. Admitido a Exame prints in full with no footnote, and
                ' any other value prints its description.
                Select Case aver
                    Case AverbAngola.CurriculoAlternativo
                        n.Averbamentos = "a)"
                        legend = "a) - Aluno com currículo Alternativo (Decreto-Presidencial 20_2011)"
                    Case AverbAngola.FaltaAssiduidade
                        n.Averbamentos = "b)"
                        legend = "b) - A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa"
                    Case AverbAngola.DataAdmissaoAluno
                        n.Averbamentos = "c)"
                        legend = "c) - A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa"
                    Case AverbAngola.Transferido
                        n.Averbamentos = "d)"
                        legend = "d) - Transferido"
                    Case AverbAngola.AdmitidoAExame
                        n.Averbamentos = "Admitido a Exame"
                        legend = ""
                    Case AverbAngola.Faltas
                        n.Averbamentos = "e)"
                        legend = AverbAngola.Faltas.GetDescription()
                    Case AverbAngola.VaiComMediaFinalAplicada
                        n.Averbamentos = "f)"
                        legend = AverbAngola.VaiComMediaFinalAplicada.GetDescription()
                    Case Else
                        n.Averbamentos = aver.GetDescription()
                End Select
                ' Legend entries are kept unique across students. The empty legend from
                ' AdmitidoAExame or Case Else is left out.
                If legend <> "" AndAlso Not legenda.Contains(legend) Then
                    legenda.Add(legend)
                End If
            End If

            ' Enrollment situations 2, 3, 4, 7 and 9 overwrite the annotation with the situation
            ' name and date. Because each check runs in turn, a later match wins, and a legend
            ' line added above for this student stays in the footnotes.
            If key_value.Value.SituacaoId = 2 Then
                n.Averbamentos = "Anulou Matricula (" + key_value.Value.DataSituacao.To_ddmmyyyy_ZeroPadded() + ")"
            End If
            If key_value.Value.SituacaoId = 3 Then
                n.Averbamentos = "Transferido (" + key_value.Value.DataSituacao.To_ddmmyyyy_ZeroPadded() + ")"
            End If
            If key_value.Value.SituacaoId = 4 Then
                n.Averbamentos = "Excluido por Faltas (" + key_value.Value.DataSituacao.To_ddmmyyyy_ZeroPadded() + ")"
            End If
            If key_value.Value.SituacaoId = 7 Then
                n.Averbamentos = "Mudou de Turma (" + key_value.Value.DataSituacao.To_ddmmyyyy_ZeroPadded() + ")"
            End If
            If key_value.Value.SituacaoId = 9 Then
                n.Averbamentos = "Assistente (" + key_value.Value.DataSituacao.To_ddmmyyyy_ZeroPadded() + ")"
            End If

            l.Add(n)
        Next

        Return l
    End Function


    ''' <summary>
    ''' Parameters for one run. PK_Turma is mutable because JoinPages changes it between pages.
    ''' </summary>
    Protected Class MyData
        Inherits DTOReport
        Public Sub New(pksTurma As List(Of Integer), pkTurma As Integer, periodoInicial As Integer, anoLetivo As Integer, totalFaltas As Boolean)
            Me.totalFaltas = totalFaltas
            PKs_Turma = pksTurma
            PK_Turma = pkTurma
            Me.Periodo = periodoInicial
            Me.anoLetivo = anoLetivo
        End Sub

        Public Property Periodo As Integer

        Public Property PKs_Turma As List(Of Integer)
        Public Property PK_Turma As Integer
        Public Property anoLetivo As Integer

        Public Property totalFaltas As Boolean
    End Class

    ''' <summary>
    ''' Uses the period to pick the class observation (Periodo - 1, so index 2 for period 3). For
    ''' class years 74, 77 and 80, the legend and column title change from CPE to CE and the exam
    ''' flag is set. The legend lines are joined with "; " into the report, and derived classes may
    ''' override this method to change the layout.
    ''' </summary>
    Protected Overridable Function GetRelatorio(dto As MyData, cabecalhoRelatorio As Relatorios.Alunos.AN27.Formula.Nota, lista As List(Of Relatorios.Alunos.AN27.Formula.Nota), legenda As List(Of String)) As Telerik.Reporting.Report

        Dim escola As New GLOBAL_.EscolaService
        Dim turmas As New TurmaService
        Dim obs As String = New TurmaServiceNovoLayout().DaListaObservacoesTurma(dto.PK_Turma)(dto.Periodo - 1)
        Dim infoFooter As DTOReport.FooterDataPautaFrequencia = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)

        Dim legenda_tipo_altas = "CAP - Classificação final atribuída pelo professor; CPE - Classificação da prova escolar; CF - Classificação final;"
        Dim cpe_header = "CPE"
        Dim isExame = False
        If turmas.DaIDAnoPeloIDTurma(dto.PK_Turma).IsIn({74, 77, 80}) Then
            legenda_tipo_altas = "CAP - Classificação final atribuída pelo professor; CE - Classificação do exame; CF - Classificação final;"
            cpe_header = "CE"
            isExame = True
        End If

        Dim rt As Relatorios.Alunos.AN27 = New Relatorios.Alunos.AN27 _
                (NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto, turmas.DaNomeAnoTurma(dto.PK_Turma), escola.DaNomeEscolaPelaTurma(dto.PK_Turma), turmas.DaDesignacaoTurma(dto.PK_Turma), legenda_tipo_altas, infoFooter.DT, infoFooter.TituloDocente, infoFooter.NomeOrgaoGestao, infoFooter.EscondeDiretor, infoFooter.EscondeDT, "", String.Join("; ", legenda), obs, "PAUTA DE AVALIAÇÃO", cpe_header, isExame)

        ' Adds the student rows, applies the discipline column labels from the header Nota, and
        ' then finalizes the report with SetToReport.
        rt.AddRows(lista)

        rt.SetCabecalhoDaTabela(cabecalhoRelatorio)

        rt.SetToReport()

        Return rt
    End Function
End Class
