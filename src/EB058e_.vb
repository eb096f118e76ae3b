' Two report buttons that print school documents. EB058e prints a class list for one selected
' class or for several, with optional Moral and Religious Education and Portuguese Non-Native
' Language columns, and then writes an RGPD access log. EB067_Aluno prints weekly student
' timetables, either for one enrolment or for every student of a class, building the pages in an
' asynchronous task. Both follow the same path: the click handler checks the session selection,
' then PrePrint.Open shows an options dialog whose callback adds pages with AddPage, and
' PublishWithFileName stores the finished bytes in _pdf. Fields set before the dialog opens are
' read later by the callback.
Imports Telerik.Reporting
Imports Relatorios.Alunos
Imports Relatorios.Common
Imports System.Xml.Serialization
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Core.Shared
Imports Gizmox.WebGUI.Forms
Imports InovarServices

'{-----------------------------------------------------------------------------------}
Public Class EB058e
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Starts as True and is only replaced through Print(send), so a later button click reuses the
    ''' last value given by a programmatic caller.
    ''' </summary>
    Private _send As Boolean = True
#Region " Implementação do IAmReportButton "
    ''' <summary>
    ''' Stays Nothing until a print reaches PublishWithFileName, and is then replaced on each
    ''' completed print.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public Sub New()
        ' The click action is the parameterless Print, so a user click always goes through the
        ' options dialog before anything is generated.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB058e")
        Me.ButtonToolTip = "Relação de Turma com EMR e PLNM"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed from ButtonText on every read; the value is used as the report ID, the
            ' published file name and part of the audit view text.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property
    ''' <summary>
    ''' Entry point for callers that need to choose whether the result is sent. It stores the flag
    ''' and then runs the same flow as a click.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    'Sobreescrever se for necessário filtrar os niveis de ensino a que se aplica
    '{-----------------------------------------------------------------------------------}
    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' A fixed list of seven levels is returned, whatever class is selected.
            Return {InovarServices.EnsinoBasico.NivelEnsino._1_Ciclo, InovarServices.EnsinoBasico.NivelEnsino._2_Ciclo, InovarServices.EnsinoBasico.NivelEnsino._3_Ciclo, InovarServices.EnsinoBasico.NivelEnsino._CEF, InovarServices.EnsinoBasico.NivelEnsino._Pre_Escolar_HC1a, InovarServices.EnsinoBasico.NivelEnsino._Pre_Escolar_HC3a, InovarServices.EnsinoBasico.NivelEnsino._UNECA}
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is first set to False so the dictionary has all keys.
            ' Only Turma and Turmas are enabled, because printing can target a single class or a
            ' multi-class selection.
            Dim myReturn As New Generic.Dictionary(Of ReportDataNeeded, Boolean)
            For Each ndn As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                myReturn(ndn) = False
            Next
            myReturn(ReportDataNeeded.Turma) = True
            myReturn(ReportDataNeeded.Turmas) = True
            Return myReturn
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Printing stops with a warning only when neither a single class nor a list of classes is
    ''' selected in the session.
    ''' </summary>
    Private Sub Print()
        'Inclusão de opção de ePLNM no Documento de Trabalho (Pauta) utilizado no Gestão de Processos dos Alunos.
        'Inclusão de duas opções
        'a)	COM Ed Moral e Religiosa
        'b)	SEM Emc e Religiosa
        Dim ss As SessionHelper = SessionHelper.GetFromSession()
        ''''''''''''''''''''''''''''''''''''''''''''''''
        'Estamos a imprimir uma turma
        If ss.Report.FK_Turma = 0 AndAlso ss.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' Audit state is reset here, before the dialog opens, because SaveRGPDLog reads these
        ' fields from the dialog callback. A new list keeps IDs from an earlier print out of this
        ' log.
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio
        _idsAlunosMatriculas = New List(Of IdsAlunoMatricula)

        ' The dialog calls these setters with the user's Yes/No answer, which is how ComEMR and
        ' ComPLNM reach the PrePrintDTO passed to Print(data).
        Dim setComEMR As Action(Of Boolean, PrePrintDTO) = Sub(x As Boolean, opcoes As PrePrintDTO) opcoes.ComEMR = x
        Dim setComPLNM As Action(Of Boolean, PrePrintDTO) = Sub(x As Boolean, opcoes As PrePrintDTO) opcoes.ComPLNM = x

        ' The dialog calls back into the Print(PrePrintDTO) overload with the chosen format, age
        ' date, name style and the two flags.
        PrePrint.Open(AddressOf Print, {
                      Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.DiaCalculoIdade, New Object() {}),
                      Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}),
                      Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.NomeAlunoAbreviado, New Object() {}),
                      Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.SimNao, New Object() {"Com Educação Moral e Religiosa", setComEMR, True}),
                      Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.SimNao, New Object() {"Com Português Língua Não Materna", setComPLNM, True})
                    })
    End Sub

    Private Sub Print(ByVal data As PrePrintDTO)
        Dim ss As SessionHelper = SessionHelper.GetFromSession()

        ' A multi-class selection takes priority over FK_Turma. Each class appends its pages to
        ' the same document, so a single publish covers all of them.
        If ss.Report.Turmas.Count > 0 Then
            For Each turma As KeyValuePair(Of Integer, String) In ss.Report.Turmas
                ImprimeRelacaoTurma(turma.Key, data.Formato, data.DiaCalculoIdade, data.NomeAbreviado, data.ComEMR, data.ComPLNM)
            Next
        Else
            ImprimeRelacaoTurma(ss.Report.FK_Turma, data.Formato, data.DiaCalculoIdade, data.NomeAbreviado, data.ComEMR, data.ComPLNM)
        End If

        ' Publishing runs only after every class has added its pages. The log then covers every
        ' student row that was printed in this run.
        _pdf = PublishWithFileName(_send, data, NomeReduzidoRelatorio)
        SaveRGPDLog(_idsAlunosMatriculas)

    End Sub

    ''' <summary>
    ''' Builds and appends one report for a single class, and records each printed student for the
    ''' audit log.
    ''' </summary>
    Private Sub ImprimeRelacaoTurma(pkTurma As Integer, tipo As DownloadContentType, dia As Integer, nomeAbreviado As Boolean, comEMR As Boolean, comPLNM As Boolean)

        Dim DS As DTOReport = New DTOReport()

        Dim servicoImpressao As New InovarServices.EnsinoBasico.Impressao.EB009E()
        Dim servicoEscola As New InovarServices.GLOBAL_.EscolaService
        Dim servicoTurma As New InovarServices.EnsinoBasico.TurmaService
        Dim servicoTurmaNova As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim servicoProfessor As New InovarServices.EnsinoBasico.ProfessorService

        Dim anoCicloParaTitulo As String = ""
        Dim DirectorTurma As String
        ' The class's teachers are loaded so the class director can be checked against them below.
        Dim ProfessoresInscritos As List(Of InovarServices.DALDTOs.DTOProfessores) = servicoProfessor.DaListaProfessoresTurma(pkTurma)
        Dim AnosInscritos As Generic.Dictionary(Of InovarServices.EnsinoBasico.NivelEnsino, Boolean)

        AnosInscritos = servicoTurmaNova.VerificaAnoTurmaPelaTurma(pkTurma)
        DirectorTurma = servicoTurmaNova.DaDirectorTurma(pkTurma)

        '===Elimina diretores anteriores caso o correcomente atual nao esteja inscrito como docente
        Dim z = From x In ProfessoresInscritos Where x.Nome = DirectorTurma

        If z IsNot Nothing AndAlso z.Count = 0 Then DirectorTurma = "" 'Ele não tem docencia, então não é inscrito. O pessoal de administração nao pode aparecer como proofessor na pauta

        ' The first matching level in this order sets the title: 2º, 3º, CEF, UNECA. For example,
        ' a class flagged for both 3º ciclo and CEF gets "3º CICLO". When none of the four is
        ' flagged, such as for pre-school, the title stays empty.
        Select Case True
            Case AnosInscritos(InovarServices.EnsinoBasico.NivelEnsino._2_Ciclo)
                anoCicloParaTitulo = "2º CICLO"
            Case AnosInscritos(InovarServices.EnsinoBasico.NivelEnsino._3_Ciclo)
                anoCicloParaTitulo = "3º CICLO"
                '== Anos Fora da Escola 
                'CEF
            Case AnosInscritos(InovarServices.EnsinoBasico.NivelEnsino._CEF)
                anoCicloParaTitulo = "CEF"
                'UNECA
            Case AnosInscritos(InovarServices.EnsinoBasico.NivelEnsino._UNECA)
                anoCicloParaTitulo = "UNECA"
        End Select

        ' The EMR and PLNM flags go both to the report (MostraEMR/MostraPLNM) and to the data
        ' query below, so the columns shown and the data returned use the same choice.
        Dim rel = New Relatorios.Alunos.EB058e(New Relatorios.Alunos.EB058e.Construtor() With {.IDRelatorio = Me.NomeReduzidoRelatorio, .AnoLetivo = DS.MySession.AnoLectivo.Texto, .Ciclo = anoCicloParaTitulo, .Turma = servicoTurma.DaNomeTurmaComAno(pkTurma, True), .Escola = servicoEscola.DaNomeEscolaPelaTurma(pkTurma), .DiretorTurma = DirectorTurma, .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(servicoTurma.GetFKAnoDaTurma(pkTurma)), .CursoEcoFinanciado = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(pkTurma), .MostraEMR = comEMR, .MostraPLNM = comPLNM})

        ' Rows come from the EB009E printing service in pauta mode. The table is disposed at End
        ' Using, after it has been handed to the report and its IDs have been read.
        Using tabela = servicoImpressao.Listar(pkTurma:=pkTurma,
                                               AnoLetivo:=DS.MySession.AnoLectivo.Inteiro,
                                               NumPautasTurma:=DS.MyApp.Config.NumPautaTurmaProcesso,
                                               DiaCalculoIdade:=dia,
                                               NomeAbreviado:=nomeAbreviado,
                                               pautaMode:=True,
                                               comEMR:=comEMR, comPLNM:=comPLNM
                                              )

            rel.AddSource(tabela)

            ' A row with a missing or null FK_Aluno or FK_Matricula is recorded with 0 for that ID
            ' instead of being skipped.
            For Each r As DataRow In tabela.Rows
                _idsAlunosMatriculas.Add(New IdsAlunoMatricula(idAluno:=DataRows.Try(r, "FK_Aluno", 0),
                                                          idMatricula:=DataRows.Try(r, "FK_Matricula", 0)))
            Next
        End Using

        ' The page is appended in the format chosen in the dialog.
        Me.AddPage(rel, tipo, False)

        ''''''''''''''''''''''''''''''''''''''''''
    End Sub

    ''' <summary>
    ''' Writes no log when nothing was printed. Otherwise it declares the sensitive fields shown:
    ''' birth date for students, and the ASE and NEE fields for enrolments.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunosMatriculas As IEnumerable(Of IdsAlunoMatricula))
        Dim TiposEntidades As Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String))

        If idsAlunosMatriculas.HasItems() Then
            TiposEntidades = New Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String))
            TiposEntidades(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Aluno) = {"Data de nascimento"}.ToList()
            TiposEntidades(InovarServices.RGPD_Helper.TipoEntidadeRGPD.DP_SAS_Matriculas) = {"ASE", "NEE"}.ToList()

            InovarServices.RGPD_Helper.SaveRGPDLogAlunosMatriculas(idsAlunosMatriculas.ToList(), True, True, False, False, False, False, _ip, "LandaRia", _vista, _entUtilizador, TiposEntidades)
        End If
    End Sub

    ''' <summary>
    ''' These four fields are filled in Print() before the dialog opens and are consumed in the
    ''' callback through SaveRGPDLog.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    Private _idsAlunosMatriculas As List(Of IdsAlunoMatricula)
#Region " IHaveDadosSensiveis "
#End Region
End Class


'========================================================================================
Public Class EB067_Aluno
    Inherits ButtonTelerik
    Implements IAmReportButton
    ''' <summary>
    ''' Default True; Print(send) overwrites it and ShowFinalStream passes it to
    ''' PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True
#Region " Implementação do IAmReportButton "
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
#End Region
#Region " Setup inicial "
    Private _usarNomeReduzidoDocenteHorario As Boolean = False
    ''' <summary>
    ''' Replaced from the session on each Print. It selects the student source in ListarAlunos and
    ''' is passed to the timetable query.
    ''' </summary>
    Protected _appItem As AppItem = AppItem.LandaRia
    ''' <summary>
    ''' Fixed at construction. True means the button prints the session's selected enrolment, and
    ''' False means it works from the selected class.
    ''' </summary>
    Private _chamadoNoMenuAluno As Boolean
    Public Sub New(chamadoNoMenuAluno As Boolean)
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB067A")
        Me.ButtonToolTip = "Horário Aluno"
        _chamadoNoMenuAluno = chamadoNoMenuAluno
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    ''' <summary>
    ''' Não deve ser utilizada, pois esta é uma janela que será chamada do menu acima
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '{-----------------------------------------------------------------------------------}
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Returns no levels.
            Return {}
        End Get
    End Property
    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim myReturn As New Generic.Dictionary(Of ReportDataNeeded, Boolean)
            For Each ndn As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                myReturn(ndn) = False
            Next
            myReturn(ReportDataNeeded.Turma) = True
            ' Only class and student data are requested. All other ReportDataNeeded keys are
            ' present with the value False.
            myReturn(ReportDataNeeded.Alunos) = True
            Return myReturn
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Validates the selection for the current mode and opens the options dialog, which calls back
    ''' into Imprime.
    ''' </summary>
    Private Sub Print()
        Dim ss As SessionHelper = SessionHelper.GetFromSession()
        Me._appItem = ss.Report.AppItemTurma

        _usarNomeReduzidoDocenteHorario = EnsinoBasico.Vars.SingularCases.GetManager.EscolaProfissionalIxtalor()


        ''Defino a semana
        If Not Utils.EData(CStr(ss.Report.DataHorario)) Then
            ss.Report.DataHorario = Dates.GetNext(Now, System.DayOfWeek.Monday)
            ss.SetToSession()
        End If

        ' Student-menu mode needs a selected enrolment and its dialog does not list the
        ' all-students option. Class mode needs a selected class and does list it.
        If _chamadoNoMenuAluno Then
            If ss.Report.FK_Matricula = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                Exit Sub
            End If
            PrePrint.Open(AddressOf Imprime,
                         {PrePrint.Opcao.ListaTempos,
                         PrePrint.Opcao.AssinaturaServicosAdministracaoEscolar})
        Else
            If ss.Report.FK_Turma = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
                Exit Sub
            End If
            PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.ListaTempos, PrePrint.Opcao.AssinaturaServicosAdministracaoEscolar)
        End If
    End Sub

    ''' <summary>
    ''' Repeats the week check before branching, so the later timetable query always reads a valid
    ''' DataHorario from the session.
    ''' </summary>
    Private Sub Imprime(data As PrePrintDTO)
        Dim _ss As SessionHelper = SessionHelper.GetFromSession()

        ''Defino a semana
        If Not Utils.EData(CStr(_ss.Report.DataHorario)) Then
            _ss.Report.DataHorario = Dates.GetNext(Now, System.DayOfWeek.Monday)
            _ss.SetToSession()
        End If


        If data.TodosAlunos Then
            ImprimeTodos(data)
        Else
            ImprimeUm(data)
        End If
    End Sub

    ''' <summary>
    ''' Uses the students picked in the dialog when there are any, and otherwise every enrolment of
    ''' the session's class. The keys are treated as enrolment IDs.
    ''' </summary>
    Private Sub ImprimeTodos(data As PrePrintDTO)
        Dim _ss As SessionHelper = SessionHelper.GetFromSession()
        'Pode ter sido escolhida uma lista de alunos
        '''''''''''''''''''''''''''''''''''''''''''''
        Dim myData As New MyData() With {.Config = data}
        Dim _Alunos As New Dictionary(Of Integer, String)
        Dim _ListaAlunos As New List(Of Integer)
        _ListaAlunos = If(data.Alunos.Any(), data.Alunos.Keys.ToList(), ListarAlunos(_ss.Report.FK_Turma))

        ' The dictionary drops repeated IDs, so each enrolment gets exactly one page.
        For Each a In _ListaAlunos
            If Not _Alunos.ContainsKey(a) Then
                _Alunos.Add(a, "")
            End If
        Next

        If Not _Alunos.Any Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        myData.Config.Alunos = _Alunos
        ''''''''''''''''''''''''''''''''''''''''''''''''

        Dim task1 As New ASyncTask()
        ''Executa de forma assincrona
        task1.Run(AddressOf StartASyncPrint, myData, AddressOf ShowFinalStream, myData)
    End Sub

    ''' <summary>
    ''' Prints the session's single enrolment after checking that a student is selected.
    ''' </summary>
    Private Sub ImprimeUm(data As PrePrintDTO)
        Dim _ss As SessionHelper = SessionHelper.GetFromSession()
        If _ss.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If
        Dim myData As New MyData() With {.Config = data}
        Dim _Alunos As New Dictionary(Of Integer, String)
        _Alunos.Add(_ss.Report.FK_Matricula, "")
        myData.Config.Alunos = _Alunos
        Dim task1 As New ASyncTask()
        ''Executa de forma assincrona
        task1.Run(AddressOf StartASyncPrint, myData, AddressOf ShowFinalStream, myData)
    End Sub

    ''' <summary>
    ''' When there is no data or the student set is empty, no pages are added, but the finishing
    ''' callback still publishes.
    ''' </summary>
    Private Sub StartASyncPrint(data As MyData)
        If data IsNot Nothing AndAlso data.Config IsNot Nothing AndAlso data.Config.Alunos.Any Then
            Dim dataSemana As Date = data.MySession.Report.DataHorario
            ' The new timetable layout is used unless the fixed time-slot list was chosen in the
            ' dialog.
            Dim novaVersaoHorario As Boolean = Not data.Config.ListaTemposFixo


            ' Pages follow the dictionary's insertion order, which is either the dialog selection
            ' or the class listing.
            For Each item In data.Config.Alunos

                GenerateReportPage(dataSemana, item.Key, novaVersaoHorario, data.Config.AssinaturaServicosAdministracaoEscolar)

                '''''''''''''''''''''''''''''''''''''''''''

            Next
        End If
    End Sub

    ''' <summary>
    ''' Every page uses period C1 and a fixed "Diretor(a) de turma" signature label, and is always
    ''' added as PDF whatever format was chosen elsewhere.
    ''' </summary>
    Private Sub GenerateReportPage(dataSemana As Date, idMatricula As Integer, novaVersaoHorario As Boolean, assinaturaServicosAdministrativos As Boolean)
        Dim periodo As Relatorios.Common.SubHorario.Tipo = SubHorario.Tipo.C1

        Using rel As New EB067_HLT("EB067")

            Dim hb As New InovarServices.Consulta.Impressao.EB067_Aluno
            ' The timetable formula for one enrolment and week is built with the current _appItem.
            Dim mytabela As Relatorios.Alunos.EB067_HLT_PR.Formula = hb.GetFormula(idMatricula, Me._appItem, dataSemana, False, False, novaVersaoHorario)

            mytabela.FromConsulta = True

            rel.AssinaturaServicosAdministrativos = assinaturaServicosAdministrativos
            rel.SetToReport(periodo, mytabela, "Diretor(a) de turma", Nothing, Nothing, Nothing)
            ' The report is disposed at End Using right after it is appended, so AddPage must take
            ' what it needs before that point.
            Me.AddPage(rel, DownloadContentType.PDF, False)

        End Using
    End Sub

    ''' <summary>
    ''' Runs after the asynchronous work and publishes every page accumulated on the button.
    ''' </summary>
    Private Sub ShowFinalStream(data As MyData)
        Me._pdf = PublishWithFileName(Me._send, data.Config, NomeReduzidoRelatorio)
    End Sub

    ''' <summary>
    ''' Carries the dialog options together with the DTOReport session data, which StartASyncPrint
    ''' reads as MySession, across the asynchronous call.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport
        Public Property Config() As PrePrintDTO
    End Class

    ''' <summary>
    ''' Returns distinct, positive enrolment IDs for a class from the source that matches _appItem.
    ''' For any other app item it returns an empty list, and ImprimeTodos then shows its no-records
    ''' warning.
    ''' </summary>
    Private Function ListarAlunos(PKTurma As Integer) As List(Of Integer)

        Dim myReturn As New List(Of Integer)


        If (_appItem = AppItem.LandaRia) Then
            Dim servMat As New InovarServices.EnsinoBasico.MatriculasNovoLayoutService()
            For Each r As DataRow In servMat.DaListaAlunosTurma(PKTurma, False).Rows
                Dim idMatr As Integer = DataRows.Try(Of Integer)(r, InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0)
                ' IDs of 0 or below, including the fallback 0 for a missing column, are skipped.
                If (idMatr > 0) Then
                    If Not myReturn.Contains(idMatr) Then
                        myReturn.Add(idMatr)
                    End If
                End If
            Next

        ElseIf (_appItem = AppItem.InovarProfissional) Then

            Dim servTurm As New InovarProfissionalDAL.DAL.TurmaWebService()
            For Each dtoAluno In servTurm.GetListaAlunosTurma_InovarAlunos(PKTurma)
                Dim idMatr As Integer = dtoAluno._IDMatricula
                If (idMatr > 0) Then
                    If Not myReturn.Contains(idMatr) Then
                        myReturn.Add(idMatr)
                    End If
                End If
            Next

        End If

        Return myReturn
    End Function

End Class
