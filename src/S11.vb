' Produces a secondary-school biographical record report for one or more students and publishes it
' through the base button's page and publishing machinery. An interactive run goes from Print
' through the pre-print dialog to StartPrinting, then PrintAsASync and Finish. PrintComunicacoes
' skips the dialog and drives one known student straight through GerarMapa015 and Finish. For each
' student, GerarMapa015 fills a grades table and identity fields held in class-level variables,
' and ImprimeMapa012 reads those variables to build one report page. Printed student ids are
' collected so Finish can write a single data-protection log entry.
Imports InovarDal
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports MembershipRolesProfiles.RGPD

Public Class S11 : Inherits ButtonTelerik : Implements IAmReportButton, IHaveDadosSensiveis, IAmReportComunicacoes

#Region "Class Data"

    ''' <summary>
    ''' Carries one print run's state: the chosen student, the pre-print options, and the report
    ''' context whose session supplies the class and enrolment selections. PK_Aluno is overwritten
    ''' for each student in turn during a multi-student run.
    ''' </summary>
    Private Class MyData
        Property PK_Aluno As Integer
        Property Config As PrePrintDTO
        Property FinalStream As List(Of IO.Stream)
        Property dtoReport As DTOReport

        ''' <summary>
        ''' The interactive path uses this form, which creates a fresh DTOReport. PrintComunicacoes
        ''' passes in the caller's context instead.
        ''' </summary>
        Public Sub New()
            dtoReport = New DTOReport
        End Sub

        Public Sub New(dto As DTOReport)
            dtoReport = dto
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Set from the constructor argument. When True, the pre-print dialog also offers printing
    ''' every student of the class.
    ''' </summary>
    Private _fromMatriculas As Boolean

#Region "Properties"

    ''' <summary>
    ''' Defaults to True and is set back to True after each Finish, so a Print(False) call affects
    ''' only that one run.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Stays Nothing until SetDadosRGPD runs, so that call must come before PrintAsASync, which
    ''' appends to this list.
    ''' </summary>
    Private _idsAlunos As List(Of Integer)

#End Region


#Region "Constructores"
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New(allowTurma As Boolean)
        _fromMatriculas = allowTurma

        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S11")
        Me.ButtonToolTip = "Registo biográfico completo (Secundário)"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region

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
    ''' Stores the flag for Finish, then starts the same interactive flow a button click would.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Marks every ReportDataNeeded value as not needed except Aluno, so the dictionary has exactly
    ''' one key per enum member.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim mydata = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each foo As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                mydata(foo) = False
            Next

            mydata(ReportDataNeeded.Aluno) = True

            Return mydata
        End Get
    End Property

    ''' <summary>
    ''' Reads the selected student from the session now, before the dialog opens, and keeps it in
    ''' _report_FK_Aluno for the dialog callback.
    ''' </summary>
    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(MyBase.SessionId))

        _report_FK_Aluno = SessionHelper.GetFromSession.Report.FK_Aluno

        If _fromMatriculas Then
            PrePrint.Open(AddressOf StartPrinting, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.IncluirExamesExternos)
        Else
            PrePrint.Open(AddressOf StartPrinting, PrePrint.Opcao.IncluirExamesExternos)
        End If
    End Sub
    Private _report_FK_Aluno As Integer
    ''' <summary>
    ''' Callback from the pre-print dialog; pairs the chosen options with the student captured in
    ''' Print.
    ''' </summary>
    Private Sub StartPrinting(c As PrePrintDTO)
        Dim dto = _report_FK_Aluno
        Dim data = New MyData
        data.Config = c
        data.PK_Aluno = dto
        StartPrinting(data)
    End Sub

    ''' <summary>
    ''' Refuses to print when a single student is wanted but none is selected, or when the whole
    ''' class is wanted but no class is selected. Otherwise it resets the log list, records the
    ''' class for the funding check, generates every page and publishes.
    ''' </summary>
    Private Sub StartPrinting(dto As MyData)
        If dto.Config.TodosAlunos = False AndAlso dto.PK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
        ElseIf dto.Config.TodosAlunos AndAlso dto.dtoReport.MySession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Else
            SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador)

            _pkTurma = dto.dtoReport.MySession.Report.FK_Turma

            PrintAsASync(dto)
            Finish(dto.Config)
        End If
    End Sub

    ''' <summary>
    ''' Publishes with a new options object that carries only the format and extension, so no other
    ''' dialog option reaches publishing. The returned bytes replace whatever _pdf the last
    ''' generated page left there.
    ''' </summary>
    Private Sub Finish(config As PrePrintDTO)
        _pdf = PublishWithFileName(_send,
                                               New PrePrintDTO With {.Formato = config.Formato,
                                                                     .Extensao = config.Extensao},
                                               NomeReduzidoRelatorio)
        _send = True
        SaveRGPDLog(_idsAlunos)
    End Sub
#Region "async"
    ''' <summary>
    ''' Starts from the students of the session's class. When not printing the whole class,
    ''' enrolments with a positive value in the session's Matriculas narrow that list by enrolment
    ''' id. If there are none, only the selected student is kept, so that student is printed only if
    ''' present in the class list. Students are then sorted by school settings and processed one
    ''' after another, and each id is added to the log list after its page is generated.
    ''' </summary>
    Private Sub PrintAsASync(data As MyData)
        Dim app = data.dtoReport.MyApp
        Dim alunosTurma = New InovarServices.EnsinoBasico.TurmaService().DaListaAlunosTurma(data.dtoReport.MySession.Report.FK_Turma)
        If Not data.Config.TodosAlunos Then
            Dim x As Dictionary(Of Integer, Integer) = data.dtoReport.MySession.Report.Matriculas.Where(Function(c) c.Value > 0).ToDictionary(Function(k) k.Key, Function(v) v.Value)
            If x.Count = 0 Then
                alunosTurma = alunosTurma.Where(Function(c) c.FK_Aluno = data.PK_Aluno).ToList
            Else
                Dim idsMatriculas = x.Select(Function(kvp) kvp.Key).ToList
                alunosTurma = alunosTurma.Where(Function(c) idsMatriculas.Contains(c.FK_Matricula)).ToList
            End If
        End If


        ' Name, class order number and process number are supplied as keys; the two school
        ' configuration flags decide which of them orders the output.
        Utils.SetStudentsSorted(alunosTurma, Function(x) x.NomeAluno, Function(x) x.NumeroOrdemTurma, Function(x) x.NumeroProcesso, app.Config.OrdenarPautaAlfabeticamente, app.Config.NumPautaTurmaProcesso)

        For Each x In alunosTurma
            data.PK_Aluno = x.FK_Aluno
            GerarMapa015(data)
            _idsAlunos.Add(data.PK_Aluno)
        Next

    End Sub

#Region "S11"
    ''' <summary>
    ''' Both lists are recreated at the start of each student, so enrolment ids and legends never
    ''' carry over from one student to the next.
    ''' </summary>
    Private idsMatricula As List(Of Integer)
    Private _listaLegendas As List(Of String)

    ''' <summary>
    ''' Gathers one student's data into the table and into the class-level report variables, then
    ''' hands them to ImprimeMapa012. Those variables are overwritten per student, so each page must
    ''' be built before the next student starts.
    ''' </summary>
    Private Sub GerarMapa015(data As MyData)
        idsMatricula = New List(Of Integer)
        _listaLegendas = New List(Of String)
        Dim service = New ImpressoesService()


        Dim listaPrePrint As List(Of Integer) = New List(Of Integer)

        Dim dtMapa015 = New DataTable()
        dtMapa015.Columns.Add("Disciplina", GetType(String))

        ' Nine slots of thirteen columns follow the subject column, giving 118 columns. Slot i
        ' holds one year's columns suffixed with i, for example AnoEscolar3 through PK_Matricula3.
        For i = 1 To 9
            dtMapa015.Columns.Add("AnoEscolar" & i, GetType(String))
            dtMapa015.Columns.Add("Ano" & i, GetType(String))
            dtMapa015.Columns.Add("Turma" & i, GetType(String))
            dtMapa015.Columns.Add("NumeroOrdem" & i, GetType(String))
            dtMapa015.Columns.Add("PrimeiroPeriodo" & i, GetType(String))
            dtMapa015.Columns.Add("SegundoPeriodo" & i, GetType(String))
            dtMapa015.Columns.Add("TerceiroPeriodo" & i, GetType(String))
            dtMapa015.Columns.Add("CE" & i, GetType(String))
            dtMapa015.Columns.Add("CI" & i, GetType(String))
            dtMapa015.Columns.Add("FT" & i, GetType(String))
            dtMapa015.Columns.Add("FI" & i, GetType(String))
            dtMapa015.Columns.Add("ResultadoFinal" & i, GetType(String))
            dtMapa015.Columns.Add("PK_Matricula" & i, GetType(Integer))
        Next

        dtMapa015.AcceptChanges()

        'Passar turmas das Horas de Complemento

        listaPrePrint.Clear()
        listaPrePrint.Add(14)
        listaPrePrint.Add(15)
        listaPrePrint.Add(16)

        ' The service receives the empty table and returns a filled one, which replaces the local
        ' reference. It also receives _listaLegendas, which ImprimeMapa012 later joins into the
        ' legend line.
        dtMapa015 = New RegBiograficoSecundarioService().RegistoBioNew(dtMapa015, data.PK_Aluno, listaPrePrint, _listaLegendas, 8, data.Config.IncluirExamesExternos)

        ' Orders the student's enrolments newest first by enrolment date and takes the first cell,
        ' which is the class id of the latest enrolment. This id is used only to find the class
        ' curriculum below.
        Dim pkTurma As Integer = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Matricula.Columns.Pk_Matricula).From(DALENSINOBASICO.Matricula.Schema).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(data.PK_Aluno).OrderDesc(DALENSINOBASICO.Matricula.Columns.DataMatricula).ExecuteDataSet().Tables(0).FirstCell(Of Integer)(0)

        Dim ultimoCicloFrequentado = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(data.PK_Aluno).[And](DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioCollection)().FirstOrDefault()

        ' With no active secondary qualification record, the course is the latest class's
        ' curriculum name. Otherwise it is the qualification's curriculum, shown as decree and
        ' name joined by " - ".
        If ultimoCicloFrequentado Is Nothing Then
            Dim curriculoTurma = New CurriculosService().DaCursoDaTurma(pkTurma)
            curso = curriculoTurma.Nome
        Else
            Dim curriculoAluno = New DALENSINOBASICO.Curso(ultimoCicloFrequentado.Fk_Curriculo)
            curso = curriculoAluno.DecretoLei & " - " & curriculoAluno.Nome
        End If


        Dim dtImagem = service.ImprimirFotoAluno(data.PK_Aluno)
        Dim attd_Ident = New DALIDENT.IdentAluno(data.PK_Aluno)
        ' Reset before each student so an empty birth date does not reuse the previous student's
        ' value; the identification fields below are reset the same way.
        dataNascimento = Nothing
        If attd_Ident.NascimentoHasValue Then
            dataNascimento = attd_Ident.Nascimento.To_ddmmyyyy_ZeroPadded
        End If

        cargoservicosadministrativos = (data.dtoReport.MyApp.Escola.TipoChefeServicosAdministrativos)

        Dim rowDocIdent As DataRow()
        Dim _query = New InovarServices.GLOBAL_.UtilService
        Dim ti As DataTable = _query.DaTipoIdentificacao(False)

        identificacao = Nothing
        tipodocident = Nothing
        ' Precedence is the other document, then Bi, then Cedula, then Passaporte, and only the
        ' first one present is printed. Its type abbreviation is read from the identification type
        ' table, with "" when Abrev has no value.
        If attd_Ident.OutroDocIdent IsNot DBNull.Value Then

            ' A stored type of 0 is treated as type 1, so the abbreviation lookup still has a type
            ' id to match.
            If attd_Ident.Id_TipoDocIdent = 0 Then attd_Ident.Id_TipoDocIdent = 1
            identificacao = attd_Ident.OutroDocIdent
            rowDocIdent = ti.Select("PKTipoIdent = " & attd_Ident.Id_TipoDocIdent)
            tipodocident = rowDocIdent(0).Try(Of String)("Abrev", "")
        ElseIf (attd_Ident.BiHasValue) Then
            'Bi
            identificacao = attd_Ident.Bi.ToString
            rowDocIdent = ti.Select("PKTipoIdent = 1")
            tipodocident = rowDocIdent(0).Try(Of String)("Abrev", "")
        ElseIf attd_Ident.Cedula IsNot DBNull.Value Then
            'Cartão de cidadao
            identificacao = (attd_Ident.Cedula)
            rowDocIdent = ti.Select("PKTipoIdent = 2")
            tipodocident = rowDocIdent(0).Try(Of String)("Abrev", "")
        ElseIf (attd_Ident.Passaporte IsNot DBNull.Value) Then
            'Passaporte
            identificacao = (attd_Ident.Passaporte)
            rowDocIdent = ti.Select("PKTipoIdent = 3")
            tipodocident = rowDocIdent(0).Try(Of String)("Abrev", "")
        End If

        nomeAluno = attd_Ident.Nome

        numeroProcesso = attd_Ident.NumeroProcesso
        nomePai = attd_Ident.Pai
        nomeMae = attd_Ident.Mae

        ' For this country code the birthplace is the parish named by Id_Naturalidade; for any
        ' other country it is that country's nationality name.
        If attd_Ident.Id_NaturalidadePais = 620 Then 'Portugal
            Dim freg = New DALMISI.Freguesias_Misi(attd_Ident.Id_Naturalidade)
            naturalidade = freg.Freguesia
        Else
            Dim nat = New DALMISI.Nacionalidade_Misi(attd_Ident.Id_NaturalidadePais)
            naturalidade = nat.Nacionalidade
        End If

        DivideTabelaRegBio(dtMapa015)

        ' A student with no returned rows produces no page, though the caller still adds the id to
        ' the log list.
        If dtMapa015.Rows.Count > 0 Then
            ImprimeMapa012(dtImagem, dtMapa015, Nothing, False, "ENSINO SECUNDÁRIO", data)
        End If

    End Sub

    ''' <summary>
    ''' Assembles one report page from four parts: header options in the constructor, identity
    ''' fields in the formula, the grade table as the subreport list, and optional transfer and
    ''' observation text found from the enrolment ids. The page is added to the base button's pages
    ''' and also rendered to _pdf.
    ''' </summary>
    Private Sub ImprimeMapa012(dtImagem As DataTable, dtDados As DataTable, dtEB012 As DataTable, oculataObs As Boolean, nomeDoCiclo As String, data As MyData)
        Dim matriculasNewService As New MatriculasNovoLayoutService
        Dim turmaNewService As New TurmaServiceNovoLayout

        Dim c As New Relatorios.Alunos.SEC011.Construtor
        c.CargosServicosAdministrativos = cargoservicosadministrativos
        c.IDRelatorio = Me.ButtonText
        ' Duplicate legends collected across years are dropped before joining, so {"A","B","A"}
        ' becomes "A; B".
        c.Legendas = String.Join("; ", _listaLegendas.Distinct())
        c.NivelEnsino = nomeDoCiclo
        c.SuprimeObservacoes = oculataObs
        c.SuprimeIdentificacao = False
        c.SuprimeEB015_1 = dtDados Is Nothing OrElse dtDados.Rows.Count = 0

        ' The photo comes from the first row's Foto bytes; when the table has no rows the report
        ' gets no image.
        Dim f As New Relatorios.Alunos.SEC011.Formula With
                    {
                        .DataNascimento = dataNascimento,
                        .Foto = If(dtImagem.Rows.Count = 0, Nothing, DirectCast(dtImagem.Rows(0).Item("Foto"), Byte()).ToImage),
                        .Naturalidade = naturalidade,
                        .NomeMae = nomeMae,
                        .NomePai = nomePai,
                        .TipoDocIdent = tipodocident,
                        .NumBI = identificacao,
                        .NumProcesso = numeroProcesso.ToString,
                        .NomeAluno = nomeAluno,
                        .Curso = curso
                    }

        Dim eb15List As New List(Of Relatorios.Alunos.EB15_sub2.Formula)
        eb15List = dtDados.ToTypedList(Of Relatorios.Alunos.EB15_sub2.Formula)()
        ' Must run before the transfer and observation lookups, which read idsMatricula.
        DaIdsMatricula(dtDados, dtEB012)
        If Not oculataObs Then

            Dim lista As List(Of String) = matriculasNewService.DaEscolaAntesEDepoisDaTransferencia(idsMatricula)


            Dim msgTransferencia = ""
            ' The service result is read as two entries, previous school then new school. The
            ' message appears only when the first entry is non-empty.
            If lista(0) <> "" Then
                msgTransferencia = "Transferido da(o) " & lista(0) & " para " & lista(1)
            End If
            c.Transferencia = msgTransferencia
            c.Observacoes = matriculasNewService.DaObservacoesMatricula(idsMatricula)
        End If

        ' Uses _pkTurma, the class chosen in the session or passed to PrintComunicacoes, not the
        ' latest class found per student in GerarMapa015.
        Dim financiadoPoph = turmaNewService.CheckTurmaFinanciadaPOPH(_pkTurma)
        Using r As New Relatorios.Alunos.SEC011.Relatorio(c, financiadoPoph)
            r.AddSource(f)
            r.AddSubEB15Source(eb15List)
            r.SetToReport()

            MyBase.AddPage(r, data.Config.Formato, False)

            ' Each page overwrites _pdf, so after a multi-student run it holds only the last
            ' student's rendering until Finish replaces it.
            _pdf = r.ToPDF
        End Using


    End Sub

    ''' <summary>
    ''' Returns a copy and leaves the input table unchanged. Slots 1 to 4 are dropped and slots 5 to
    ''' 8 are renamed down by four, so AnoEscolar5 becomes AnoEscolar1 and AnoEscolar8 becomes
    ''' AnoEscolar4. Slot 9 keeps its name.
    ''' </summary>
    Private Function DivideTabelaRegBio(dt As DataTable) As DataTable
        Dim changeOrderDt As DataTable = dt.Copy()


        For i = 1 To 4
            changeOrderDt.Columns.Remove("AnoEscolar" & i)
            changeOrderDt.Columns.Remove("Ano" & i)
            changeOrderDt.Columns.Remove("Turma" & i)
            changeOrderDt.Columns.Remove("NumeroOrdem" & i)
            changeOrderDt.Columns.Remove("PrimeiroPeriodo" & i)
            changeOrderDt.Columns.Remove("SegundoPeriodo" & i)
            changeOrderDt.Columns.Remove("TerceiroPeriodo" & i)
            changeOrderDt.Columns.Remove("CE" & i)
            changeOrderDt.Columns.Remove("CI" & i)
            changeOrderDt.Columns.Remove("FT" & i)
            changeOrderDt.Columns.Remove("FI" & i)
            changeOrderDt.Columns.Remove("ResultadoFinal" & i)
            changeOrderDt.Columns.Remove("PK_Matricula" & i)
        Next

        For j = 5 To 8
            changeOrderDt.Columns("AnoEscolar" & j).ColumnName = "AnoEscolar" & j - 4
            changeOrderDt.Columns("Ano" & j).ColumnName = "Ano" & j - 4
            changeOrderDt.Columns("Turma" & j).ColumnName = "Turma" & j - 4
            changeOrderDt.Columns("NumeroOrdem" & j).ColumnName = "NumeroOrdem" & j - 4
            changeOrderDt.Columns("PrimeiroPeriodo" & j).ColumnName = "PrimeiroPeriodo" & j - 4
            changeOrderDt.Columns("SegundoPeriodo" & j).ColumnName = "SegundoPeriodo" & j - 4
            changeOrderDt.Columns("TerceiroPeriodo" & j).ColumnName = "TerceiroPeriodo" & j - 4
            changeOrderDt.Columns("CE" & j).ColumnName = "CE" & j - 4
            changeOrderDt.Columns("CI" & j).ColumnName = "CI" & j - 4
            changeOrderDt.Columns("FT" & j).ColumnName = "FT" & j - 4
            changeOrderDt.Columns("FI" & j).ColumnName = "FI" & j - 4
            changeOrderDt.Columns("ResultadoFinal" & j).ColumnName = "ResultadoFinal" & j - 4
            changeOrderDt.Columns("PK_Matricula" & j).ColumnName = "PK_Matricula" & j - 4
        Next
        changeOrderDt.AcceptChanges()
        Return changeOrderDt
    End Function

    ''' <summary>
    ''' Appends the distinct enrolment ids from every PK_Matricula slot of dt and from dt1's single
    ''' PK_Matricula column, rather than replacing the list. Either table may be Nothing.
    ''' idsMatricula must already exist, which GerarMapa015 ensures.
    ''' </summary>
    Private Sub DaIdsMatricula(dt As DataTable, dt1 As DataTable)
        If dt IsNot Nothing Then
            ' Slots 1 to 9 are scanned. The Contains check skips any slot the table does not
            ' have.
            For i = 1 To 9
                If dt.Columns.Contains("PK_Matricula" & i) Then
                    idsMatricula.AddRange(dt.Distinct(Of Integer)("PK_Matricula" & i))
                End If
            Next
        End If

        If dt1 IsNot Nothing Then
            If dt1.Columns.Contains("PK_Matricula") Then
                idsMatricula.AddRange(dt1.Distinct(Of Integer)("PK_Matricula"))
            End If

        End If

    End Sub

#Region "Report Variables"
    ''' <summary>
    ''' Per-student values set in GerarMapa015 and read by ImprimeMapa012.
    ''' </summary>
    Private dataNascimento As String
    Private naturalidade As String
    Private nomePai As String
    Private nomeMae As String
    Private tipodocident As String

#End Region
    ''' <summary>
    ''' Class id used only for the funding check in ImprimeMapa012.
    ''' </summary>
    Private _pkTurma As Integer

    Private curso As String
    Private nomeAluno As String
    Private numeroProcesso As Integer
    Private identificacao As String

    Private cargoservicosadministrativos As String
#End Region

    ''' <summary>
    ''' Registers the user and the report label for the log, and starts an empty list of printed
    ''' students.
    ''' </summary>
    Private Sub SetDadosRGPD(entidadeUser As RGPD_LOG_Entidade)
        Me.RGPD_SetDados(entidadeUser, $"{Me.NomeReduzidoRelatorio} {Me.NomeExtensoRelatorio}")
        _idsAlunos = New List(Of Integer)
    End Sub

    ''' <summary>
    ''' The four data categories logged are fixed here. Duplicate ids are removed first, since a
    ''' student can be added more than once.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        Const c_Move_Dados_Contacto = "Contactos"
        Const c_Move_Dados_Foto = "Foto do aluno"
        Dim a As New List(Of String)({"Data de nascimento",
                                      "Doc. Ident",
                                      c_Move_Dados_Contacto,
                                      c_Move_Dados_Foto
                                      })

        Dim idsAlunosU = idsAlunos.Distinct.ToList  ' certificar que nao ha ids repetidos
        Me.RGPD_SaveLog(InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunosU), a)
    End Sub

#End Region

#Region "Interface Method"

    ''' <summary>
    ''' Handles one student without the dialog. It clears earlier pages and the PDF, uses a default
    ''' PrePrintDTO in place of dialog options, and publishes through Finish. With idAluno 0 nothing
    ''' is generated and PDF stays Nothing.
    ''' </summary>
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        Me.ClearPages()
        _pdf = Nothing
        _send = send

        If idAluno <> 0 Then

            SetDadosRGPD(dtoR.GetEntidadeUtilizador)

            _pkTurma = idTurma

            Dim data = New MyData(dtoR)
            data.PK_Aluno = idAluno
            data.Config = New PrePrintDTO
            Me.GerarMapa015(data)
            ' Replaces the list, so the log names exactly this student.
            _idsAlunos = {idAluno}.ToList
            Finish(data.Config)
        End If
    End Sub

#End Region
End Class
