' Builds the secondary-school biographical record report for one student, for a set of enrolments
' taken from the session, or for every student of a class, in the format chosen in the print
' dialog, and logs the personal data it exposes. Print opens the PrePrint options dialog, and the
' dialog calls back into StartPrinting. StartPrinting checks the session selection, captures the
' user, caller IP and report name for the access log, runs PrintAsASync and then publishes the
' pages. PrintAsASync calls GerarMapa012 once per student, which loads grades, latest enrolment,
' course, photo and identity data into the instance's private fields and then calls ImprimeMapa012
' to add that student's page. Because those fields, idsMatricula and _listaLegendas are shared on
' the instance, GerarMapa012 and ImprimeMapa012 must run as a pair for each student before the
' next student starts.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.DALDTOs
Imports InovarServices.GLOBAL_
Imports InovarDal
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports MembershipRolesProfiles.RGPD

Public Class S09
#Region "Telerik"
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis
#End Region

#Region "Fields"
    ''' <summary>
    ''' Set from the constructor's allowTurma; when True, Print requires a class in the session and
    ''' the dialog offers the all-students option.
    ''' </summary>
    Private _fromMatriculas As Boolean
    ''' <summary>
    ''' Passed to PublishWithFileName; a button click keeps the default True, while Print(send) and
    ''' PrintSemConfiguracoes overwrite it before the run starts.
    ''' </summary>
    Private _send As Boolean = True
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    ''' <summary>
    ''' These three are captured once per run in StartPrinting and read only by SaveRGPDLog, so the
    ''' log entry names the user, caller IP and report of that run.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Recreated at each run in StartPrinting and filled with every student id passed to
    ''' GerarMapa012, including students whose grades table was empty and who got no page.
    ''' </summary>
    Private _idsAlunos As List(Of Int32)
#End Region


    ''' <summary>
    ''' allowTurma only decides which options the dialog offers; the click handler is the
    ''' parameterless Print, which always opens the dialog first.
    ''' </summary>
    Public Sub New(allowTurma As Boolean)
        _fromMatriculas = allowTurma
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "S09")
        Me.ButtonToolTip = "Registo biográfico (Secundário)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' The report declares no teaching levels, since an empty array is returned.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is first set to False so the dictionary has a key for
            ' each one; then only Turma and Aluno are switched on.
            Dim nd As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                nd(item) = False
            Next

            'Add data that is needed
            nd(ReportDataNeeded.Turma) = True
            nd(ReportDataNeeded.Aluno) = True

            Return nd
        End Get
    End Property

    ''' <summary>
    ''' Skips the PrePrint dialog and goes straight to StartPrinting with a config where only
    ''' Formato is set to PDF; every other option keeps the PrePrintDTO default.
    ''' </summary>
    Public Sub PrintSemConfiguracoes(ByVal send As Boolean)
        _send = send
        StartPrinting(New PrePrintDTO With {
            .Formato = DownloadContentType._pdf
        })
    End Sub

#Region "Print"
    Private Sub Print()
        Dim MySession = SessionHelper.GetFromSession()
        If _fromMatriculas Then
            If MySession.Report.FK_Turma = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
                Return
            End If

            ' The dialog returns the chosen options to StartPrinting as a PrePrintDTO.
            PrePrint.Open(AddressOf StartPrinting, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.IncluirExamesExternos)
        Else
            PrePrint.Open(AddressOf StartPrinting, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.IncluirExamesExternos)
        End If
    End Sub

    Private Sub StartPrinting(ByVal data As PrePrintDTO)
        ' The starting student comes from the session's report selection; PrintAsASync overwrites
        ' PK_Aluno for each student it processes.
        Dim _data = New MyData With {.Config = data, .PK_Aluno = SessionHelper.GetFromSession().Report.FK_Aluno}
        'Select student
        If Not _data.Config.TodosAlunos AndAlso _data.PK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If

        'Select turma
        If _data.Config.TodosAlunos AndAlso _data.MySession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' The logging context is gathered after the checks pass, so a rejected run leaves the
        ' previous values in place.
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"
        _idsAlunos = New List(Of Integer)

        ' PrintAsASync adds every student's page before it returns, so PublishWithFileName then
        ' sends the whole set with the format and extension taken from the dialog.
        PrintAsASync(_data)
        PublishWithFileName(_send, New PrePrintDTO With {.Formato = _data.Config.Formato, .Extensao = _data.Config.Extensao}, NomeReduzidoRelatorio)
    End Sub

    Private Sub PrintAsASync(ByVal data As MyData)
        Dim newListStream As New List(Of IO.Stream)
        ' In class mode the same MyData object is reused, and PK_Aluno is overwritten for each
        ' student listed by TurmaService.
        If data.Config.TodosAlunos Then
            Dim mTurmaService As New InovarServices.EnsinoBasico.TurmaService()
            For Each aluno In mTurmaService.DaListaAlunosTurma(data.MySession.Report.FK_Turma)
                data.PK_Aluno = aluno.FK_Aluno
                GerarMapa012(data)
                _idsAlunos.Add(data.PK_Aluno)
            Next

        Else
            Dim _matriculas As Dictionary(Of Integer, Integer)
            _matriculas = data.MySession.Report.Matriculas

            ' With no enrolment selection in the session, the current student is put under key 0
            ' so the loop runs once; values of 0 or less are skipped, so {7: 1234, 8: 0} prints
            ' only student 1234.
            If _matriculas.Count = 0 Then
                _matriculas(0) = data.PK_Aluno
            End If

            For Each _matricula In _matriculas.Where(Function(x) x.Value > 0)
                data.PK_Aluno = _matricula.Value
                GerarMapa012(data)
                _idsAlunos.Add(data.PK_Aluno)
            Next
        End If
        ' One log entry covers the whole run and is written after all pages are built.
        SaveRGPDLog(_idsAlunos)
    End Sub

    Private Sub GerarMapa012(ByVal data As MyData)
        ' Both lists are recreated per student, so observations and legends of an earlier student
        ' do not carry into the next page.
        idsMatricula = New List(Of Integer)
        _listaLegendas = New List(Of String)
        Dim mService As New ImpressoesService
        Dim _IdTurmaSelecionada As New List(Of Integer)
        ' The schema has one Disciplina column plus 13 columns for each of 12 year blocks, 157 in
        ' all, each suffixed with its block number, such as CE1 through CE12; the split functions
        ' rely on these names.
        Dim dtVazia As New DataTable

        dtVazia.Columns.Add("Disciplina", GetType(String))
        For i = 1 To 12
            dtVazia.Columns.Add("AnoEscolar" & i, GetType(String))
            dtVazia.Columns.Add("Ano" & i, GetType(String))
            dtVazia.Columns.Add("Turma" & i, GetType(String))
            dtVazia.Columns.Add("NumeroOrdem" & i, GetType(String))
            dtVazia.Columns.Add("PrimeiroPeriodo" & i, GetType(String))
            dtVazia.Columns.Add("SegundoPeriodo" & i, GetType(String))
            dtVazia.Columns.Add("TerceiroPeriodo" & i, GetType(String))
            dtVazia.Columns.Add("CE" & i, GetType(String))
            dtVazia.Columns.Add("CI" & i, GetType(String))
            dtVazia.Columns.Add("FT" & i, GetType(String))
            dtVazia.Columns.Add("FI" & i, GetType(String))
            dtVazia.Columns.Add("ResultadoFinal" & i, GetType(String))
            dtVazia.Columns.Add("PK_Matricula" & i, GetType(Int32))
        Next
        dtVazia.AcceptChanges()

        ' Copied while dtVazia still has no rows and before it goes to RegistoBioNew, so dtVazia2
        ' stays an empty 157-column table; it later replaces a Nothing dt2.
        Dim dtVazia2 As DataTable = dtVazia.Copy()
        _IdTurmaSelecionada.Clear()
        _IdTurmaSelecionada.Add(14)
        _IdTurmaSelecionada.Add(15)
        _IdTurmaSelecionada.Add(16)
        ' The service gets the empty schema, the student, the fixed id list, the legend list, 12
        ' and the external exams flag; its table is what gets split and printed.
        Dim mDtDados1 As DataTable = New RegBiograficoSecundarioService().RegistoBioNew(dtVazia, data.PK_Aluno, _IdTurmaSelecionada, _listaLegendas, 12, data.Config.IncluirExamesExternos)

        ' Read per student, though it comes from the school settings; ImprimeMapa012 passes it to
        ' the report builder.
        cargoservicosadministrativos = data.MyApp.Escola.TipoChefeServicosAdministrativos

        'OBTER A PRIMEIRA  MATRICULA
        Dim dtMatricula As DataTable = InovarDal.DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma,
                                                DALENSINOBASICO.Matricula.Columns.Pk_Matricula) _
                                        .From(DALENSINOBASICO.Matricula.Schema) _
                                        .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                        .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(data.PK_Aluno) _
                                        .OrderDesc(DALENSINOBASICO.Matricula.Columns.DataMatricula) _
                                        .ExecuteDataSet.Tables(0)
        ' The query orders by DataMatricula descending, so the first row is the most recent
        ' enrolment; its class id drives the course lookup and the POPH check, and its enrolment
        ' id (0 when no row) drives the transfer text.
        Dim _idTurma As Integer = dtMatricula.FirstCell(Of Int32)(0)
        lastIdMatricula = dtMatricula.GetFirstRow.Try(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0)

        Dim objRegBio As DALIDENT.HabilitacoesSecundario = InovarDal.DALIDENT.DB.Select() _
                                              .From(DALIDENT.HabilitacoesSecundario.Schema) _
                                              .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(data.PK_Aluno) _
                                              .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                                              .ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioCollection)() _
                                              .FirstOrDefault()

        'NÃO SE TRATA DE UMA ESCOLA PC
        If objRegBio Is Nothing Then

            Dim _dtoCurso As DTOCursoTurma = New CurriculosService().DaCursoDaTurma(_idTurma)
            curso = _dtoCurso.Nome
        Else

            Dim cur As New DALENSINOBASICO.Curso(objRegBio.Fk_Curriculo)
            curso = cur.DecretoLei & " - " & cur.Nome
        End If

        Dim dtImagem As DataTable = mService.ImprimirFotoAluno(data.PK_Aluno)
        Dim dmAluno As New DALIDENT.IdentAluno(data.PK_Aluno)

        ' Formatted as zero-padded day, month and year.
        If dmAluno.NascimentoHasValue Then
            dataNascimento = dmAluno.Nascimento.To_ddmmyyyy_ZeroPadded
        End If

        Dim dtTipoIdent As DataTable = New InovarServices.GLOBAL_.UtilService().DaTipoIdentificacao(False)

        ' OutroDocIdent wins, with type id 0 treated as 1; otherwise BI uses type 1, Cedula type 2
        ' and Passaporte type 3; the abbreviation comes from the Abrev column of the type row
        ' whose PKTipoIdent matches.
        If Not dmAluno.OutroDocIdent Is DBNull.Value Then
            If dmAluno.Id_TipoDocIdent = 0 Then
                dmAluno.Id_TipoDocIdent = 1
            End If
            identificacao = dmAluno.OutroDocIdent
            tipodocident = dtTipoIdent.Select("PKTipoIdent = " & dmAluno.Id_TipoDocIdent)(0).Try("Abrev", "")
        Else
            If dmAluno.BiHasValue Then
                identificacao = dmAluno.Bi.ToString
                tipodocident = dtTipoIdent.Select("PKTipoIdent = 1")(0).Try("Abrev", "")
            ElseIf Not dmAluno.Cedula Is DBNull.Value Then
                identificacao = dmAluno.Cedula
                tipodocident = dtTipoIdent.Select("PKTipoIdent = 2")(0).Try("Abrev", "")
            ElseIf Not dmAluno.Passaporte Is DBNull.Value Then
                identificacao = dmAluno.Passaporte
                tipodocident = dtTipoIdent.Select("PKTipoIdent = 3")(0).Try("Abrev", "")
            End If
        End If

        nomeAluno = dmAluno.Nome
        numeroProcesso = dmAluno.NumeroProcesso
        nomePai = dmAluno.Pai

        nomeMae = dmAluno.Mae

        ' When the birth country id is 620 the parish name from Id_Naturalidade is used; for any
        ' other country it is that country's nationality name.
        If dmAluno.Id_NaturalidadePais = 620 Then
            naturalidade = New DALMISI.Freguesias_Misi(dmAluno.Id_Naturalidade).Freguesia
        Else
            naturalidade = New DALMISI.Nacionalidade_Misi(dmAluno.Id_NaturalidadePais).Nacionalidade
        End If

        ' dt2 holds blocks 5 to 8 renumbered 1 to 4 when block 5 is filled, and dt3 holds blocks 9
        ' to 12 renumbered 1 to 4 when block 9 is filled; each is Nothing otherwise.
        Dim dt2 As DataTable = DivideTabelaRegBio(mDtDados1)
        Dim dt3 As DataTable = DivideTabelaRegBio2(mDtDados1)
        SeparaDT(mDtDados1)

        If dt2 Is Nothing Then
            dt2 = dtVazia2
        End If

        ' A student whose grades table has no rows gets no page, but the id is still added to the
        ' RGPD log list by the caller.
        If mDtDados1.Rows.Count > 0 Then
            ImprimeMapa012(dtImagem, mDtDados1, dt2, dt3, Nothing, False, False, data, _idTurma)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the table has at least one row and the first row's AnoEscolar5 is not
    ''' "--"; only the first row is checked.
    ''' </summary>
    Private Function SeparaDT(ByVal dt As DataTable) As Boolean
        If dt Is Nothing Then
            Return False
        End If

        If dt.Rows.Count = 0 Then Return False

        If dt.Rows(0).Try("AnoEscolar5", "") <> "--" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same test as SeparaDT, but on AnoEscolar9, so it gates the split that keeps blocks 9 to 12.
    ''' </summary>
    Private Function SeparaDT2(ByVal dt As DataTable) As Boolean
        If dt Is Nothing Then
            Return False
        End If

        If dt.Rows.Count = 0 Then Return False

        If dt.Rows(0).Try("AnoEscolar9", "") <> "--" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds one student's page from the fields set by GerarMapa012; GerarMapa012 always calls it
    ''' with dtEB012 Nothing and both hide flags False.
    ''' </summary>
    Private Sub ImprimeMapa012(ByVal dtImagem As DataTable, ByVal dtDados1 As DataTable, ByVal dtDados2 As DataTable, ByVal dtDados3 As DataTable, ByVal dtEB012 As DataTable, ByVal ocultaObs As Boolean, ByVal ocultaIdent As Boolean, ByVal data As MyData, idTurma As Integer)
        Dim _matricService As New MatriculasNovoLayoutService()
        Dim _turmaService As New TurmaServiceNovoLayout()
        Dim rpt As New Relatorios.Alunos.SEC009.Construtor With {.CargosServicosAdministrativos = cargoservicosadministrativos, .IDRelatorio = Me.ButtonText, .SuprimeIdentificacao = ocultaIdent, .SuprimeObservacoes = ocultaObs}
        With rpt
            ' A Nothing or empty table hides the matching sub-report, so the empty dtVazia2
            ' swapped in by GerarMapa012 also gives SuprimeEB015_1 = True.
            .SuprimeEB015_1 = dtDados2 Is Nothing OrElse dtDados2.Rows.Count = 0
            .SuprimeEB015_2 = dtDados3 Is Nothing OrElse dtDados3.Rows.Count = 0
            ' Legends are de-duplicated before joining, so A, B, A gives "A; B".
            .Legenda = String.Join("; ", _listaLegendas.Distinct())
        End With
        Dim objRep1 As New Relatorios.Alunos.SEC009.Formula
        With objRep1
            .Curso = curso
            .NomeAluno = nomeAluno
            .NumProcesso = numeroProcesso.ToString
            .NumBI = identificacao
            .TipoDocIdent = tipodocident
            .DataNascimento = dataNascimento
            .NomePai = nomePai
            .NomeMae = nomeMae
            .Naturalidade = naturalidade
            ' The photo is set only when ImprimirFotoAluno returns a row, and its Foto column is
            ' converted from bytes to an image.
            If dtImagem.Rows.Count > 0 Then
                .Foto = CType(dtImagem.Rows(0)("Foto"), Byte()).ToImage()
            End If
        End With

        Dim EB015_Sec01List As New List(Of Relatorios.Alunos.EB15_Sec01.Formula)
        EB015_Sec01List = dtDados1.ToTypedList(Of Relatorios.Alunos.EB15_Sec01.Formula)


        Dim dados2List As New List(Of Relatorios.Alunos.EB15_Sec.Formula)
        If Not dtDados2 Is Nothing AndAlso dtDados2.Rows.Count > 0 Then
            dados2List = dtDados2.ToTypedList(Of Relatorios.Alunos.EB15_Sec.Formula)
        End If

        Dim dados3List As New List(Of Relatorios.Alunos.EB15_Sec.Formula)
        If Not dtDados3 Is Nothing AndAlso dtDados3.Rows.Count > 0 Then
            dados3List = dtDados3.ToTypedList(Of Relatorios.Alunos.EB15_Sec.Formula)
        End If
        ' Enrolment ids are read from all 12 year blocks of dtDados1 and of the renumbered dtDados2.
        ' dtEB012 is Nothing here, so it adds nothing.
        DaIdsMatricula(dtDados1, dtEB012, dtDados2)

        If Not ocultaObs Then

            Dim listaEscolas As List(Of String) = _matricService.DaEscolaAntesEDepoisDaTransferencia(lastIdMatricula)
            Dim Transferencia As String = ""
            ' Index 0 is the school before the transfer and index 1 the school after it; the text
            ' is built only when index 0 is not empty.
            If listaEscolas(0) <> "" Then
                Transferencia = "Transferido da " + listaEscolas(0) + " para " + listaEscolas(1)
            End If

            rpt.Transferencia = Transferencia
            rpt.Observacoes = _matricService.DaObservacoesMatricula(idsMatricula)
        End If

        'CHECK TURMA FINANCIADA POPH
        Dim _checkTurmaFinanciada As Boolean = _turmaService.CheckTurmaFinanciadaPOPH(idTurma)


        'Add source to report
        Using s = New Relatorios.Alunos.SEC009.Relatorio(rpt, _checkTurmaFinanciada)
            s.AddSource(objRep1)
            EB015_Sec01List.ForEach(Sub(inSource) s.AddSubEB15_01Source(inSource))
            dados2List.ForEach(Sub(inSource) s.AddSubEB15Source(inSource))
            dados3List.ForEach(Sub(inSource) s.AddSubEB15Source3(inSource))
            s.SetToReport()
            AddPage(s, data.Config.Formato, False)
        End Using

    End Sub

#Region "Divide Tabela pra impressao"

    ''' <summary>
    ''' Works on a copy: blocks 1 to 8 are dropped and blocks 9 to 12 renamed 1 to 4, so CE11
    ''' becomes CE3; removing comes first because renaming a column to a name still in the table
    ''' throws DuplicateNameException.
    ''' </summary>
    Private Function DivideTabelaRegBio2(ByVal dt As DataTable) As DataTable
        If Not SeparaDT2(dt) Then Return Nothing
        Dim dts As DataTable = dt.Copy()

        For i = 1 To 8
            dts.Columns.Remove("AnoEscolar" & i)
            dts.Columns.Remove("Ano" & i)
            dts.Columns.Remove("Turma" & i)
            dts.Columns.Remove("NumeroOrdem" & i)
            dts.Columns.Remove("PrimeiroPeriodo" & i)
            dts.Columns.Remove("SegundoPeriodo" & i)
            dts.Columns.Remove("TerceiroPeriodo" & i)
            dts.Columns.Remove("CE" & i)
            dts.Columns.Remove("CI" & i)
            dts.Columns.Remove("FT" & i)
            dts.Columns.Remove("FI" & i)
            dts.Columns.Remove("ResultadoFinal" & i)
            dts.Columns.Remove("PK_Matricula" & i)
        Next

        For i = 9 To 12
            dts.Columns("AnoEscolar" & i).ColumnName = "AnoEscolar" & (i - 8)
            dts.Columns("Ano" & i).ColumnName = "Ano" & (i - 8)
            dts.Columns("Turma" & i).ColumnName = "Turma" & (i - 8)
            dts.Columns("NumeroOrdem" & i).ColumnName = "NumeroOrdem" & (i - 8)
            dts.Columns("PrimeiroPeriodo" & i).ColumnName = "PrimeiroPeriodo" & (i - 8)
            dts.Columns("SegundoPeriodo" & i).ColumnName = "SegundoPeriodo" & (i - 8)
            dts.Columns("TerceiroPeriodo" & i).ColumnName = "TerceiroPeriodo" & (i - 8)
            dts.Columns("CE" & i).ColumnName = "CE" & (i - 8)
            dts.Columns("CI" & i).ColumnName = "CI" & (i - 8)
            dts.Columns("FT" & i).ColumnName = "FT" & (i - 8)
            dts.Columns("FI" & i).ColumnName = "FI" & (i - 8)
            dts.Columns("ResultadoFinal" & i).ColumnName = "ResultadoFinal" & (i - 8)
            dts.Columns("PK_Matricula" & i).ColumnName = "PK_Matricula" & (i - 8)
        Next

        dts.AcceptChanges()

        Return dts

    End Function

    ''' <summary>
    ''' Works on a copy: blocks 1 to 4 are dropped and blocks 5 to 8 renamed 1 to 4, so AnoEscolar7
    ''' becomes AnoEscolar3; blocks 9 to 12 keep their names, so the result has blocks 1 to 4 and 9
    ''' to 12.
    ''' </summary>
    Private Function DivideTabelaRegBio(ByVal dt As DataTable) As DataTable
        If Not SeparaDT(dt) Then Return Nothing
        Dim dts As DataTable = dt.Copy()

        For i = 1 To 4
            dts.Columns.Remove("AnoEscolar" & i)
            dts.Columns.Remove("Ano" & i)
            dts.Columns.Remove("Turma" & i)
            dts.Columns.Remove("NumeroOrdem" & i)
            dts.Columns.Remove("PrimeiroPeriodo" & i)
            dts.Columns.Remove("SegundoPeriodo" & i)
            dts.Columns.Remove("TerceiroPeriodo" & i)
            dts.Columns.Remove("CE" & i)
            dts.Columns.Remove("CI" & i)
            dts.Columns.Remove("FT" & i)
            dts.Columns.Remove("FI" & i)
            dts.Columns.Remove("ResultadoFinal" & i)
            dts.Columns.Remove("PK_Matricula" & i)
        Next

        For i = 5 To 8
            dts.Columns("AnoEscolar" & i).ColumnName = "AnoEscolar" & (i - 4)
            dts.Columns("Ano" & i).ColumnName = "Ano" & (i - 4)
            dts.Columns("Turma" & i).ColumnName = "Turma" & (i - 4)
            dts.Columns("NumeroOrdem" & i).ColumnName = "NumeroOrdem" & (i - 4)
            dts.Columns("PrimeiroPeriodo" & i).ColumnName = "PrimeiroPeriodo" & (i - 4)
            dts.Columns("SegundoPeriodo" & i).ColumnName = "SegundoPeriodo" & (i - 4)
            dts.Columns("TerceiroPeriodo" & i).ColumnName = "TerceiroPeriodo" & (i - 4)
            dts.Columns("CE" & i).ColumnName = "CE" & (i - 4)
            dts.Columns("CI" & i).ColumnName = "CI" & (i - 4)
            dts.Columns("FT" & i).ColumnName = "FT" & (i - 4)
            dts.Columns("FI" & i).ColumnName = "FI" & (i - 4)
            dts.Columns("ResultadoFinal" & i).ColumnName = "ResultadoFinal" & (i - 4)
            dts.Columns("PK_Matricula" & i).ColumnName = "PK_Matricula" & (i - 4)
        Next

        dts.AcceptChanges()

        Return dts

    End Function

#End Region

#Region "local properties"
    ''' <summary>
    ''' Per-student values written by GerarMapa012 and read by ImprimeMapa012; each call pair
    ''' overwrites them for the next student.
    ''' </summary>
    Private nomeAluno As String
    Private numeroProcesso As Int32
    Private identificacao As String
    Private dataNascimento As String
    Private naturalidade As String
    Private nomePai As String
    Private nomeMae As String
    Private idsMatricula As List(Of Integer)
    Private tipodocident As String
    Private _listaLegendas As List(Of String)
    Private curso As String
    Private cargoservicosadministrativos As String
    Private lastIdMatricula As Int32
#End Region

    ''' <summary>
    ''' Appends the enrolment ids of every PK_Matricula1 to PK_Matricula12 column present in dt and
    ''' dt2, plus a single PK_Matricula column in dt1; the combined list is not de-duplicated here.
    ''' </summary>
    Private Sub DaIdsMatricula(ByVal dt As DataTable, ByVal dt1 As DataTable, ByVal dt2 As DataTable)
        For i = 1 To 12
            If Not dt Is Nothing AndAlso dt.Columns.Contains("PK_Matricula" & i) Then
                idsMatricula.AddRange(dt.Distinct(Of Integer)("PK_Matricula" & i))
            End If

            If Not dt2 Is Nothing AndAlso dt2.Columns.Contains("PK_Matricula" & i) Then
                idsMatricula.AddRange(dt2.Distinct(Of Integer)("PK_Matricula" & i))
            End If

        Next

        If Not dt1 Is Nothing AndAlso dt1.Columns.Contains("PK_Matricula") Then
            idsMatricula.AddRange(dt1.Distinct(Of Integer)("PK_Matricula"))
        End If
    End Sub

#End Region

#Region "RGPD"
    ''' <summary>
    ''' Writes nothing when no student was processed; otherwise one entry lists each distinct
    ''' student id with the fields the report shows.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        If idsAlunos.HasItems() Then
            ' These are the personal data fields the report exposes: birth date, identity document
            ' and student photo.
            Dim _campos As List(Of String) = {"Data de nascimento", "Doc. Ident", "Foto do aluno"}.ToList()
            Dim _log = RGPD_Helper.BuildLog(_ip,
                                            _vista,
                                            InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList),
                                            _campos,
                                            _entUtilizador)
            RGPD_Helper.SaveRGPDLog(_log)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Per-run carrier of the dialog options and the current student, whose PK_Aluno changes as
    ''' PrintAsASync moves from student to student.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

        Public Property PK_Aluno As Integer
        Public Property Config As PrePrintDTO
        Public Property FinalStream As List(Of IO.Stream)
    End Class
End Class
