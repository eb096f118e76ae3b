' Builds the secondary-school biographical record report for one or more students. It delivers the
' result as one merged PDF or as a zip of Word documents. Print opens a pre-print dialog, which
' hands its options to StartPrinting. StartPrinting checks the session's student or class
' selection and starts a background task: PrintAsASync gathers one report stream per student and
' class through GerarMapa014 and ImprimeMapa014, then ShowFinalStream packages the streams, sends
' or publishes the bytes and writes a personal-data access log. The printed student ids and caller
' details live in fields shared by these steps, so StartPrinting must run first.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoSecundario
Imports InovarServices.GLOBAL_

Public Class S10
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis


    ''' <summary>
    ''' Per-run state carried through the background task: PK_Aluno is rewritten for each student
    ''' printed, and FinalStream holds the generated streams until ShowFinalStream packages them.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

        Public Property PK_Aluno As Integer
        Public Property Config As PrePrintDTO

        Public Property FinalStream As List(Of IO.Stream)
    End Class

    Dim _fromMatriculas As Boolean
    ''' <summary>
    ''' Selects delivery in ShowFinalStream: True sends the file through SendFile, False publishes
    ''' it on the bus. Being a field, it keeps its last value for later runs.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Bytes of the last packaged output, either the merged PDF or the zipped Word files, exposed
    ''' through PDF.
    ''' </summary>
    Dim _pdf() As Byte

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Sub New(ByVal allowTurma As Boolean)

        MyBase.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "S10")
        MyBase.ButtonToolTip = "Registo biográfico (Secundário) do corrente ano"

        _fromMatriculas = allowTurma
        MyBase.SetActionToPrintClick(AddressOf Print)

    End Sub

    ''' <summary>
    ''' Caller entity, IP and view name are captured in StartPrinting before the task starts and are
    ''' read by SaveRGPDLog at its end.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    Private _idsAlunos As List(Of Integer)

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the delivery mode before opening the dialog, so the mode applies to the run that
    ''' follows.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ReadOnly Property NiveisEnsino As Inovarservices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {Inovarservices.EnsinoBasico.NivelEnsino.EnsinoSecundario}
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every enum value gets an entry set to False first, so the dictionary is complete
            ' before Turma and Aluno are marked as needed.
            Dim ret = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each nd As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(nd) = False
            Next

            ret(ReportDataNeeded.Turma) = True
            ret(ReportDataNeeded.Aluno) = True

            Return ret
        End Get
    End Property

    Private Sub Print()

        If _fromMatriculas Then

            PrePrint.Open(AddressOf StartPrinting, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.ComAcoesDisciplinares, PrePrint.Opcao.IncluirExamesExternos, PrePrint.Opcao.PDF_DOC)

        Else

            PrePrint.Open(AddressOf StartPrinting, PrePrint.Opcao.ComAcoesDisciplinares, PrePrint.Opcao.IncluirExamesExternos, PrePrint.Opcao.PDF_DOC)

        End If

    End Sub

    Private Sub StartPrinting(data As PrePrintDTO)
        Dim myData = New MyData With
        {
               .Config = data,
               .PK_Aluno = SessionHelper.GetFromSession.Report.FK_Aluno
        }
        If Not myData.Config.TodosAlunos AndAlso myData.PK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If
        If myData.Config.TodosAlunos AndAlso myData.MySession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"
        ' A fresh list per run, filled by GerarMapa014 and read by SaveRGPDLog.
        _idsAlunos = New List(Of Integer)

        Dim _task As New ASyncTask()

        ' PrintAsASync runs as the first action and fills FinalStream; ShowFinalStream is the
        ' second action and reads it.
        _task.Run(Sub() PrintAsASync(myData), Sub() ShowFinalStream(myData))

    End Sub

    Private Sub PrintAsASync(data As MyData)

        Dim _ret As New List(Of IO.Stream)

        If (data.Config.TodosAlunos) Then
            Dim tsrv = New InovarServices.EnsinoBasico.TurmaService
            data.PK_Aluno = 0
            _ret.AddRange(GerarMapa014(data))
        Else
            Dim _alunos = data.MySession.Report.Matriculas
            ' When no enrolments are selected in the session, the chosen student is stored under
            ' key 0 so the loop still prints it. Entries with a value of 0 or less are skipped.
            If _alunos.Count = 0 Then
                _alunos(0) = data.PK_Aluno
            End If

            For Each mat In _alunos.Where(
                Function(x) x.Value > 0
            )
                Dim idAluno = mat.Value
                ' Overwritten on the shared MyData for each student, because GerarMapa014 reads
                ' the student id from it.
                data.PK_Aluno = idAluno
                _ret.AddRange(GerarMapa014(data))
            Next
        End If

        data.FinalStream = _ret

    End Sub

    Private Sub ShowFinalStream(data As MyData)

        ' Null streams are dropped before counting, so a run that produced only nulls ends with
        ' the no-records warning.
        data.FinalStream.RemoveAll(Function(x) x Is Nothing)

        If data.FinalStream.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        ' PDF output merges all streams into one document. Word output zips the streams into one
        ' archive, with ".doc" passed for the entries.
        If data.Config.Formato = Inovarmais.Core.Shared.DownloadContentType.PDF Then
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, data.FinalStream)
        ElseIf data.Config.Formato = Inovarmais.Core.Shared.DownloadContentType.MSWord Then

            _pdf = Zip.CompressStreamsToByteArray(data.FinalStream, ".doc")

        End If

        If _send Then
            MyBase.SendFile(_pdf, $"{NomeReduzidoRelatorio}{data.Config.Extensao}", data.Config.Formato)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, data.Config.Extensao, data.Config.Formato))
        End If

        ' Streams are cleaned only after packaging and delivery, since both of those steps read
        ' them.
        UiExtensions.Clean(data.FinalStream)

        SaveRGPDLog(_idsAlunos)

    End Sub

    Private Function GerarMapa014(data As MyData) As List(Of IO.Stream)
        Dim tsrv = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim impSrv As New InovarServices.EnsinoSecundario.ImpressoesService

        Dim ret As New List(Of IO.Stream)

        ' Each pair's key is the student id, and its value is a string list whose first item is
        ' the enrolment id. In the whole-class run PK_Aluno is 0 here.
        For Each idAluno As KeyValuePair(Of Integer, List(Of String)) In tsrv.DaListaAlunosTurmaParaEB014(data.MySession.Report.FK_Turma, data.PK_Aluno)
            Const nro_turma_mob = 0
            Dim idMatricula = Utils.CInteger(idAluno.Value(nro_turma_mob))
            Dim num_processo = idAluno.Value(1)
            Dim nome_aluno = idAluno.Value(2)
            Dim listaTurmas = (New InovarServices.EnsinoSecundario.TurmaService).DaListaTurmasDoAluno(idMatricula)

            ' One report stream is produced per class of the enrolment, using that class's
            ' first-term start date and third-term end date from the session configuration.
            For Each turma In listaTurmas
                Dim dt = impSrv.ImprimirS10(idMatricula, turma.idTurma, data.MySession.AnoLectivo.Inteiro, data.MySession.ConfigTurmaGlobal.Inicio1P(turma.idTurma),
                                            data.MySession.ConfigTurmaGlobal.Fim3P(turma.idTurma), data.Config.IncluirExamesExternos)
                Dim fk_ano_escolaridade = CursoArtisticoHelper.DaIdAnoEscolaridadeMatricula(idMatricula, turma.idAno, turma.idTurma)
                ' When the enrolment's school-year id differs from the class's year id, the label
                ' is that year's designation followed by "º ". Otherwise the class's own year text
                ' is used.
                Dim ano As String = If(fk_ano_escolaridade = turma.idAno, turma.ano, New InovarDal.DALIDENT.NomeAnoEscolar(fk_ano_escolaridade).Designacao & "º ")
                ret.Add(ImprimeMapa014(idAluno.Key, idMatricula, dt, ano, turma.turma, turma.idTurma, data))
            Next turma
            ' The student is recorded for the personal-data log once per pair, even when the
            ' enrolment had no classes.
            _idsAlunos.Add(idAluno.Key)

        Next idAluno

        Return ret

    End Function

    Private Function ImprimeMapa014(idAluno As Integer, idMatricula As Integer, dt As DataTable, ano As String, nomeTurma As String, idTurma As Integer, data As MyData) As IO.Stream

        Dim ret As IO.Stream
        Dim msrv As New InovarServices.EnsinoBasico.MatriculasNovoLayoutService
        Dim usrv As New InovarServices.GLOBAL_.UtilService

        Using rd As New SEC010_RegistoBiograficoAluno
            Dim ae = New InovarDal.DALIDENT.IdentAluno(idAluno)
            Dim conc_naturalidade = ""
            Dim freg_naturalidade = ""
            Dim num_ordem = ""
            Dim observacoes = ""
            Dim data_nascimento = ""
            Dim doc_ident = ""
            Dim num_telefone = ""

            If ae.NascimentoHasValue Then data_nascimento = InovarMais.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(ae.Nascimento)

            ' Identity document priority is other document, then BI, then cédula, then passport.
            ' The first one present is used.
            If ae.OutroDocIdent IsNot DBNull.Value Then
                doc_ident = ae.OutroDocIdent
            ElseIf ae.BiHasValue Then
                doc_ident = ae.Bi.ToString
            ElseIf ae.Cedula IsNot DBNull.Value Then
                doc_ident = ae.Cedula
            Else
                If ae.Passaporte IsNot DBNull.Value Then
                    doc_ident = ae.Passaporte
                End If
            End If

            If Trim(ae.TELEFONE1) <> "" Then num_telefone = ae.TELEFONE1
            ' A non-blank mobile number replaces the landline.
            If Trim(ae.Telemovel) <> "" Then num_telefone = ae.Telemovel

            ' The place of birth is resolved from the parish code, whose first four characters
            ' form the municipality code. For example, a code "ABCDEF" looks up municipality
            ' "ABCD". Lookups that find nothing leave the names empty.
            Dim frg_natur = usrv.DaCodFreguesia(usrv.TryGetValue(Of Integer)(ae.Id_Naturalidade, 0))
            Dim conc_natur = Mid(frg_natur, 1, 4)
            Dim dis_natur = Mid(frg_natur, 1, 2)

            Dim conc As New InovarDal.DALMISI.Concelhos_Misi(usrv.DaIDConcelho(conc_natur))
            If Not conc.IsNew Then conc_naturalidade = conc.Concelho

            Dim frg As New InovarDal.DALMISI.Freguesias_Misi(usrv.DaIDFreguesia(frg_natur))
            If Not frg.IsNew Then freg_naturalidade = frg.Freguesia

            ' Order number, transition result, observations and disciplinary actions are filled
            ' only when an enrolment id exists.
            If idMatricula <> 0 Then

                Dim mat As New InovarDal.DALENSINOBASICO.Matricula(idMatricula)
                If mat.NumeroOrdemTurmaHasValue Then
                    num_ordem = mat.NumeroOrdemTurma.ToString
                End If

                ' The Transita formula is set only when a row has a third-term grade other than
                ' '--'. It starts from the enrolment's TransitaExtenso, is replaced by the
                ' assessment linked to this enrolment and class when one exists, and becomes "--"
                ' if still empty.
                If dt.Select("Nota_TerceiroPeriodo <> '--'").Count > 0 Then
                    Dim transita = usrv.TryGetValue(Of String)(mat.TransitaExtenso, "")

                    Dim t = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema) _
                            .Where(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
                            .And(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(idTurma) _
                            .ExecuteSingle(Of InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma)()

                    If t IsNot Nothing Then
                        Dim amt = New InovarDal.DALENSINOBASICO.AvaliacaoMatricula(t.Fk_AvaliacaoMatricula)
                        If amt IsNot Nothing Then
                            transita = amt.Avaliacao
                        End If
                    End If

                    If transita = "" Then transita = "--"

                    rd.DataDefinition.FormulaFields("Transita").Text = "'" & transita & "'"
                End If

                If Trim(observacoes) <> "" Then
                    observacoes = observacoes & vbCrLf & mat.Observacoes
                Else
                    observacoes = mat.Observacoes
                End If

                If data.Config.ComAcoesDisciplinares Then
                    Dim accoesdisciplinares = (New AccoesDisciplinaresService).GetRegistosDisciplinares_Matriculas({idMatricula}, InovarMais.Core.Shared.AppItem.Secundario)

                    If accoesdisciplinares.Any Then
                        ' Each action becomes "Ação Discp: dd/mm/yyyy (reason)". The actions are
                        ' joined by commas and added on a new line when observations already
                        ' exist.
                        Dim ad = String.Join(", ", accoesdisciplinares.Select(Function(x) InovarMais.Core.Extensions.StringExt.FormatWith("Ação Discp: {0} ({1})", InovarMais.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(x.DataOcorrencia), x.DescricaoMotivo)))
                        observacoes &= CStr(IIf(Trim(observacoes) <> "", vbCrLf & ad, ad))
                    End If
                End If

            End If

            Dim curso_turma = (New InovarServices.EnsinoBasico.CurriculosService).DaCursoDaTurma(idTurma)

            Dim esc_antes_depois_transferencia = msrv.DaEscolaAntesEDepoisDaTransferencia(idMatricula)
            Dim transferido_para = ""
            ' The transfer text appears only when the first returned school name is not empty; the
            ' second item is the destination school.
            If esc_antes_depois_transferencia(0) <> "" Then
                transferido_para = $"Transferido da {esc_antes_depois_transferencia(0)} para {esc_antes_depois_transferencia(1)}"
            End If

            ' Subreport 0 takes the header, subreport 1 the grades table and subreport 2 the
            ' footer.
            data.FillHeader(rd.Subreports(0))
            rd.Subreports(1).Database.Tables(0).SetDataSource(dt)
            rd.DataDefinition.FormulaFields("Curso").Text = curso_turma.Nome.ToCrystal
            rd.DataDefinition.FormulaFields("NomeAluno").Text = ae.Nome.ToCrystal
            ' Plain values are wrapped in single quotes to form Crystal string literals (the
            ' class name escaped by ToCrystal first), while the others go through ToCrystal.
            rd.DataDefinition.FormulaFields("NumProcesso").Text = "'" & CStr(ae.NumeroProcesso) & "'"
            rd.DataDefinition.FormulaFields("NumBI").Text = "'" & doc_ident & "'"
            rd.DataDefinition.FormulaFields("DataNascimento").Text = "'" & data_nascimento & "'"
            rd.DataDefinition.FormulaFields("NumTelefone").Text = "'" & num_telefone & "'"
            rd.DataDefinition.FormulaFields("NomePai").Text = ae.Pai.ToCrystal
            rd.DataDefinition.FormulaFields("NomeMae").Text = ae.Mae.ToCrystal
            rd.DataDefinition.FormulaFields("Freguesia").Text = freg_naturalidade.ToCrystal
            rd.DataDefinition.FormulaFields("Concelho").Text = conc_naturalidade.ToCrystal
            rd.DataDefinition.FormulaFields("AnoLectivo").Text = data.MySession.AnoLectivo.Texto.ToCrystal
            rd.DataDefinition.FormulaFields("Num_Ordem").Text = "'" & num_ordem & "'"
            rd.DataDefinition.FormulaFields("Ano").Text = "'" & ano & "'"
            rd.DataDefinition.FormulaFields("Turma").Text = "'" & nomeTurma.ToCrystal & "'"
            rd.DataDefinition.FormulaFields("Transferencia").Text = transferido_para.ToCrystal
            rd.DataDefinition.FormulaFields("Observacoes").Text = observacoes.ToCrystal

            ' If the student has an active secondary qualification record, the first one's
            ' curriculum name replaces the course name taken from the class.
            Dim habsSecundario As InovarDal.DALIDENT.HabilitacoesSecundario = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.HabilitacoesSecundario.Schema) _
                            .Where(InovarDal.DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                            .And(InovarDal.DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                            .ExecuteAsCollection(Of InovarDal.DALIDENT.HabilitacoesSecundarioCollection)().FirstOrDefault
            If Not habsSecundario Is Nothing Then
                rd.DataDefinition.FormulaFields("Curso").Text = habsSecundario.NomeCurriculo.ToCrystal
            End If

            data.FillFooter(rd.Subreports(2), NomeReduzidoRelatorio)

            ' Word export is used only for MSWord; any other format exports PDF.
            If data.Config.Formato = Inovarmais.Core.Shared.DownloadContentType.MSWord Then
                ret = rd.ExportToStream(ExportFormatType.WordForWindows)
            Else
                ret = rd.ExportToStream(ExportFormatType.PortableDocFormat)
            End If

            rd.Close()

        End Using

        ' Disposed only after the report that bound it has been closed.
        dt.Dispose()

        Return ret

    End Function


    ''' <summary>
    ''' Logs access to birth date, identity document and contacts for the distinct students printed,
    ''' using the caller details captured in StartPrinting. Nothing is logged when no student was
    ''' printed.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        If idsAlunos.HasItems() Then
            Dim campos = New List(Of String) From {
              "Data de nascimento",
              "Doc. Ident",
              "Contactos"
            }
            Dim log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList), campos, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub

End Class
