' Two report buttons. EB182 builds, for each chosen student, a letter to the guardian listing
' absences by discipline and module, and logs access to the guardian's address. EB183 builds a
' room occupancy timetable for each selected room. Each button follows the same path: the
' constructor wires the click to Print, Print opens the PrePrint dialog with a callback, and the
' callback starts an ASyncTask. The task's work delegate adds one page per item through AddPage,
' and its completion delegate calls PublishWithFileName and stores the result in _pdf. The
' Print(send) overload sets _send before this flow starts.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.DALDTOs
Imports InovarDal.DALMISI
Imports InovarDal.DALIDENT
Imports MembershipRolesProfiles.RGPD
Imports InovarServices.GLOBAL_
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Shared

#Region "Reports"

Public Class EB182 : Inherits ButtonTelerik : Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Passed to PublishWithFileName. It stays True unless Print(send) is called with False.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Set to Nothing when Print stops on a validation warning. Otherwise StartUnionPagesToPrint
    ''' assigns the published result.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property [PDF] As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' The user entity, caller IP and view name are captured in Print() before the dialog opens.
    ''' SaveRGPDLog uses them after the pages are published.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Recreated on each Print(). GenerateReport adds one entry for every student whose page is
    ''' produced, so a guardian shared by two students appears twice.
    ''' </summary>
    Private _encEdus As List(Of DTOEncEducacao)
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB182")
        Me.ButtonToolTip = "Comunicação faltas ao encarregado de educação(com módulos)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property


    ''' <summary>
    ''' Stores the send flag and then runs the same flow as a button click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Fundamental}
        End Get
    End Property

    ''' <summary>
    ''' Starts every ReportDataNeeded value at False, then turns on only Turma, Aluno and Alunos.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                data(item) = False
            Next
            data(ReportDataNeeded.Turma) = True
            data(ReportDataNeeded.Aluno) = True
            data(ReportDataNeeded.Alunos) = True
            Return data
        End Get
    End Property

    Private Sub Print()
        Dim Session = SessionHelper.GetFromSession
        ' A class must be selected. Without one, the PDF is cleared, a warning is shown and no
        ' dialog opens.
        If Session.Report.FK_Turma = 0 Then _pdf = Nothing : MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma) : Exit Sub
        Session.SetToSession()
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador
        _ip = UI.General.GetCallerIP(Me)
        _vista = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio
        _encEdus = New List(Of DTOEncEducacao)
        ' The dialog offers PDF/DOC output, an all-students switch and a start/end date range. Its
        ' result comes back through Print(PrePrintDTO).
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.DataInicio_DataTermo)
    End Sub

    Private Sub Print(data As PrePrintDTO)

        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))

        Dim dto As New DTOReport
        dto.PrePrintConfis = data
        ' Adds the individually selected student, keyed by matrícula, to the Matriculas map. This
        ' lets the check below count that student as a selection.
        Dim _matriculas = dto.MySession.Report.Matriculas
        If dto.MySession.Report.FK_Aluno > 0 Then
            _matriculas(dto.MySession.Report.FK_Matricula) = dto.MySession.Report.FK_Aluno
        End If
        ' Stops with a warning when "all students" is off and no student is selected.
        If data.TodosAlunos = False AndAlso _matriculas.Count = 0 Then _pdf = Nothing : MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno) : Exit Sub
        Dim t As New ASyncTask(300, "")
        ' The first delegate adds the pages. The second publishes them and writes the RGPD log.
        t.Run(Sub() Me.StartASyncPrint(dto), Sub() StartUnionPagesToPrint(dto))

    End Sub

    ''' <summary>
    ''' GenerateReport reads the student ids from the session report, so each iteration overwrites
    ''' FK_Matricula and FK_Aluno on the shared DTO before the call. After the loop, the DTO holds
    ''' the last student's ids.
    ''' </summary>
    Private Sub StartASyncPrint(data As DTOReport)
        If data.PrePrintConfis.TodosAlunos Then
            With New InovarServices.EnsinoBasico.TurmaService
                Dim lista = .DaListaAlunosTurma(data.MySession.Report.FK_Turma)
                For Each aluno In lista
                    data.MySession.Report.FK_Matricula = aluno.FK_Matricula
                    data.MySession.Report.FK_Aluno = aluno.FK_Aluno
                    GenerateReport(data)
                Next
            End With
        Else
            For Each _matricula In data.MySession.Report.Matriculas
                data.MySession.Report.FK_Matricula = _matricula.Key
                data.MySession.Report.FK_Aluno = _matricula.Value
                GenerateReport(data)
            Next
        End If

    End Sub

    Private Sub GenerateReport(data As DTOReport)
        Dim servTurma As New InovarServices.EnsinoBasico.TurmaService
        Dim ds As New Impressao.EB182
        Dim diretor As DTODirectorTurma = servTurma.DaDadosDirectorTurma(data.MySession.Report.FK_Turma)

        Dim form As New Relatorios.Alunos.EB182.Construtor

        Dim serv As New InovarServices.EnsinoBasico.AlunoService
        Dim aluno As IdentAluno = serv.LerIdentificacao(data.MySession.Report.FK_Aluno)
        ' The guardian's data is found through the enrolment, and the postal code record comes
        ' from the guardian's postal code key.
        Dim encEd As DTOEncEducacao = (New MatriculaService).DaDadosEncarregadoEducacaoPelaMatricula(data.MySession.Report.FK_Matricula)
        Dim codPt As New T_Codigos_Postai(encEd.Fk_CodigoPostal)

        With form
            .AnoLetivo = data.MySession.AnoLectivo.Texto
            .Ano = servTurma.DaNomeAnoTurma(data.MySession.Report.FK_Turma)
            .Turma = servTurma.DaDesignacaoTurma(data.MySession.Report.FK_Turma)
            .IDRelatorio = Me.ButtonText
            .EncarregadoEdu = encEd.Nome
            ' Produces "Codigo - CP3  Localidade", with two spaces before the locality.
            .CodPostal = codPt.Codigo & " - " & codPt.CP3 & "  " & codPt.Localidade
            .Localidade = codPt.Localidade
            .Morada = encEd.Residencia
            .NomeAluno = aluno.Nome
            .NumProcesso = aluno.NumeroProcesso.ToString()
            .DiaSemanaHoraAt = diretor.DiaAtendimentoTexto & " - " & diretor.HoraAtendimento
            .ConcelhoDataDiretor = data.MyApp.Escola.LocalidadeImpressao & ", " & DateTime.Now.ToLongStringPortuguese
            ' Period text is the start date, then " a ", then the end date, both zero-padded
            ' day-month-year.
            .DataXaY = data.PrePrintConfis.DataInicio.To_ddmmyyyy_ZeroPadded & " a " & data.PrePrintConfis.DataTermo.To_ddmmyyyy_ZeroPadded
            .DiretorTurma = diretor.Nome


        End With
        Dim lista As New List(Of Relatorios.Alunos.EB182.Formula)
        Dim faltas_Modulo As List(Of String)
        Dim Modulo_FaltasInjustificadas As Integer
        Dim Modulo_TotalFaltas As Integer
        Dim Disciplina_FaltasInjustificadas As Integer
        Dim Disciplina_TotalFaltas As Integer
        Dim alunoFaltas As New List(Of Interm)
        ' Absence rows for this class and student within the dialog's date range.
        Dim faltas = ds.Listar(data.MySession.Report.FK_Turma, data.MySession.Report.FK_Aluno, data.PrePrintConfis.DataInicio, data.PrePrintConfis.DataTermo)
        ' A student with no absence rows gets no page and is not added to the RGPD log.
        If faltas.Rows.Count > 0 Then
            For Each f As DataRow In faltas.Rows
                ' Only the first row supplies the school-year span and the course name.
                If faltas.Rows.IndexOf(f) = 0 Then
                    'ano a que referencia
                    form.AnoInicioFim = f.Try(Of Integer)("AnoInicio") & "/" & f.Try(Of Integer)("AnoFim")
                    form.NomeCurso = f.Try(Of String)("NomeCurso")
                End If
                ' Each row is flattened to the date followed by the absence type in brackets, for
                ' example "...[I]" when Faltas is "I".
                alunoFaltas.Add(New Interm With {.disciplina = f.Try(Of String)("Disciplina"),
                        .faltas = f.Try(Of Date)("Data").To_ddmmyyyy_ZeroPadded & "[" & f.Try(Of String)("Faltas") & "]",
                        .modulo = f.Try(Of String)("Modulo")})
            Next
            ' Groups by discipline, then by module. Module counters reset for each module, while
            ' the discipline counters keep adding up across that discipline's modules.
            alunoFaltas.GroupBy(Function(x) x.disciplina, Function(s) s).ForEach(
                Sub(discipl)
                    discipl.GroupBy(Function(x) x.modulo, Function(s) s).ForEach(
                   Sub(modul)
                       faltas_Modulo = New List(Of String)
                       Modulo_FaltasInjustificadas = 0
                       Modulo_TotalFaltas = 0
                       For Each JaExiste In modul.ToList
                           ' A row counts as unjustified when its text contains "I". The date part
                           ' is digits, so in practice this tests the bracketed type.
                           If JaExiste.faltas.Contains("I") Then
                               Modulo_FaltasInjustificadas += 1
                               Disciplina_FaltasInjustificadas += 1
                           End If
                           faltas_Modulo.Add(JaExiste.faltas)
                           Modulo_TotalFaltas += 1
                           Disciplina_TotalFaltas += 1
                       Next
                       ' One row per module. For example, three absences of which two are
                       ' unjustified give Modulo_TotalFaltas 3 and Modulo_FaltasInjustificadas 2.
                       lista.Add(New Relatorios.Alunos.EB182.Formula With {
                                 .Disciplina = modul.First.disciplina,
                                 .Modulo = modul.First.modulo,
                                 .DiaFalta_tipofalta = faltas_Modulo,
                                 .Modulo_FaltasInjustificadas = Modulo_FaltasInjustificadas,
                                 .Modulo_TotalFaltas = Modulo_TotalFaltas
                                 })
                   End Sub)
                    ' Once all modules of the discipline are counted, the discipline totals are
                    ' written back into every row of that discipline. For example, module A (3
                    ' absences, 2 unjustified) and module B (1 absence, 0 unjustified) both get
                    ' totals of 4 and 2.
                    lista.Where(Function(x) x.Disciplina = discipl.First.disciplina).ForEach(
                        Sub(s)
                            s.Disciplina_FaltasInjustificadas = Disciplina_FaltasInjustificadas
                            s.Disciplina_TotalFaltas = Disciplina_TotalFaltas
                        End Sub)
                    ' Reset so the next discipline starts from zero. Without this, totals would
                    ' carry over between disciplines.
                    Disciplina_FaltasInjustificadas = 0
                    Disciplina_TotalFaltas = 0
                End Sub
                )
            Dim relat As New Relatorios.Alunos.EB182.Relatorio(form)
            relat.AddSource(lista)
            Dim dataFaltas = ds.ListarContagemDeFaltasTotal
            ' One page per student, in the format chosen in the dialog.
            AddPage(relat, data.PrePrintConfis.Formato, False)
            ' The guardian is recorded only when a page was actually added.
            _encEdus.Add(encEd)
        End If

    End Sub

    ''' <summary>
    ''' Publishes the joined pages and then logs access to the guardian data gathered during
    ''' generation.
    ''' </summary>
    Private Sub StartUnionPagesToPrint(data As DTOReport)
        _pdf = PublishWithFileName(_send, data.PrePrintConfis, Me.NomeReduzidoRelatorio)
        'REG Saving RGPD Log            
        SaveRGPDLog(_encEdus)

    End Sub

    ''' <summary>
    ''' Nothing is logged when no page was produced. Otherwise one log entry records "Morada" as the
    ''' field shown, along with the IP, view name and user captured in Print().
    ''' </summary>
    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of DTOEncEducacao))
        If encEdus.HasItems = False Then Exit Sub
        Dim campos As New List(Of String) From {"Morada"}
        Dim log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, BdItem.Dados), campos, _entUtilizador)
        RGPD_Helper.SaveRGPDLog(log)
    End Sub

    ''' <summary>
    ''' A flat holder for one absence row, used for the discipline and module grouping.
    ''' </summary>
    Private Class Interm
        Public disciplina As String
        Public modulo As String
        Public faltas As String
    End Class

End Class

''' <summary>
''' Room occupancy timetable. There is no class or student check, and no RGPD log is written.
''' </summary>
Public Class EB183 : Inherits ButtonTelerik : Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property [PDF] As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB183")
        Me.ButtonToolTip = "Horário de ocupação de sala"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public Sub Print()
        PrePrint.Open(AddressOf PrintIt, Me.GetPrePrintOptions)
    End Sub

    ''' <summary>
    ''' Overridable defaults for the dialog. The date range is the ISO week containing today, with
    ''' Key as its start and Value as its end. The room picker receives the report code and those
    ''' dates, the Saturday option is shown, and abbreviated student names default to off.
    ''' </summary>
    Public Overridable Function GetPrePrintOptions() As Tuple(Of PrePrint.Opcao, Object())()
        Dim sem = Impressao.EB183.GetISOWeekOfYear_(Now)
        Dim p As New PreImpressao_DataInicio_DataTermo.TypedParams
        p.StartDate = sem.Key
        p.EndDate = sem.Value
        Return {Tuple.Create(PrePrint.Opcao.DataInicio_DataTermo, New Object() {p}),
                Tuple.Create(PrePrint.Opcao.Salas, New Object() {"EB183", sem.Key.To_ddmmyyyy_ZeroPadded, sem.Value.To_ddmmyyyy_ZeroPadded}),
                Tuple.Create(PrePrint.Opcao.ComSabado, New Object() {}),
                Tuple.Create(PrePrint.Opcao.NomeAlunoAbreviado, New Object() {False})}
    End Function

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' No teaching levels are listed for this report.
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value is False.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                data(item) = False
            Next
            Return data
        End Get
    End Property

    Private Sub PrintIt(Config As PrePrintDTO)
        ' Application config and school year are read here and passed to ReportFactory as plain
        ' arguments, so the background work does not read them itself.
        Dim app = ApplicationHelper.GetFromApplication
        Dim anoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto
        Dim t As New ASyncTask(300, "")
        t.Run(Sub() Me.ReportFactory(Config, app.Config.TemProfissional, app.Config_profissional.AnoCurricular123, anoLetivo), Sub() Me.Finish(Config))
    End Sub

    Private Sub ReportFactory(data As PrePrintDTO, temProfissional As Boolean, anoCurricular123 As Boolean, anoLetivo As String)
        ' One report per selected room. The room's Value, its name, is passed both as a
        ' data-source argument and as the report title.
        For Each _sala In data.SalasSelecionadas
            Dim lista = Impressao.EB183.GetDataSource(data.DataInicio, data.DataTermo, _sala.Key, _sala.Value, data.ComSabado, anoLetivo, data.Formato, temProfissional, _sala.Value, data.NomeAbreviado, anoCurricular123)
            ' The report is disposed after its page has been added.
            Using relat = New Relatorios.Alunos.EB183.Relatorio(_sala.Value, anoLetivo, data.DataInicio.To_ddmmyyyy_ZeroPadded, data.DataTermo.To_ddmmyyyy_ZeroPadded, Me.NomeReduzidoRelatorio)
                relat.AddSource(lista)
                ' The layout depends on whether Saturday was included in the dialog.
                relat.SetToReport(If(data.ComSabado, Relatorios.Alunos.EB183.Relatorio.TipoRelatorio.Com_Sabado, Relatorios.Alunos.EB183.Relatorio.TipoRelatorio.Sem_Sabado))
                AddPage(relat, data.Formato, False)
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Publishes all room pages into _pdf.
    ''' </summary>
    Private Sub Finish(data As PrePrintDTO)
        _pdf = PublishWithFileName(_send, data, Me.NomeReduzidoRelatorio)
    End Sub

End Class

#End Region
