' Produces the attendance certificate for the current student and the session's enrolments, one
' page each, then publishes the pages and logs each printed student. Print() checks the student
' selection, captures the RGPD user, IP and view name, and opens the pre-print dialog with the
' PDF/DOC choice. The dialog's callback Imprime(PrePrintDTO) hands page building to an ASyncTask,
' with Finish as the second delegate; Finish publishes into _PDF and logs. The alunos list is
' state shared between these steps: it is cleared when a run starts, filled as each page is added
' and read by Finish.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles.RGPD
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Core.Extensions

''' <summary>
''' Certidao ed frequencia
''' </summary>
Public Class EB022
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    Private _send As Boolean = True
    Private _PDF As Byte()
    Public Overloads ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _PDF
        End Get
    End Property
    Public Overloads ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public Overloads ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property
    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each op In [Enum].GetValues(GetType(ReportDataNeeded))
                d(op) = False
            Next
            ' Only the student flag is requested; every other ReportDataNeeded value stays False.
            d(ReportDataNeeded.Aluno) = True

            Return d
        End Get
    End Property

    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Students whose page was added in the current run; this list is the source of the RGPD log.
    ''' </summary>
    Private alunos As New List(Of InovarDal.DALIDENT.IdentAluno)
    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB022")
        ButtonToolTip = "Certidão de Frequência"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Imprime(data As DTOReport, localidadeEscola As String)
        alunos.Clear()

        ' Takes the enrolment values and appends the selected student only when it is not already
        ' among them.
        Dim idsAlunos As List(Of Integer) = data.MySession.Report.Matriculas.Values.ToList
        If Not idsAlunos.Contains(data.MySession.Report.FK_Aluno) Then
            idsAlunos.Add(data.MySession.Report.FK_Aluno)
        End If

        For Each id As Integer In idsAlunos
            ImprimeMapa022(id, data, localidadeEscola)
        Next

        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Imprime(data As PrePrintDTO)
        Dim reportData As New DTOReport With {.PrePrintConfis = data}
        Dim localidadeEscola As String = UtilsNewLayout.GetLocalidadeEscola
        Dim asyncItem As New ASyncTask(300, "", Nothing)
        ' Page building fills alunos, and Finish, passed as the second delegate, reads it to
        ' publish and log.
        asyncItem.Run(Sub() Me.Imprime(reportData, localidadeEscola),
                      Sub() Me.Finish(reportData))
    End Sub
    Private Overloads Sub Print()
        ' Only the student id is checked. Without one it warns and the dialog never opens.
        If SessionHelper.GetFromSession.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        PrePrint.Open(AddressOf Me.Imprime, PrePrint.Opcao.PDF_DOC)
    End Sub
    Private Sub ImprimeMapa022(pkAluno As Integer, data As DTOReport, localidadeEscola As String)
        Dim svcGlobal As New InovarServices.GLOBAL_.AlunoService
        Dim AlunoSvc As New InovarServices.EnsinoBasico.CurriculosService
        Dim alunoView = svcGlobal.DaAnoTurmaAlunoV2(pkAluno, data.MySession.AnoLectivo.Inteiro)
        ' A student with no class data for the session year gets no page and is not logged.
        If alunoView Is Nothing Then
            Exit Sub
        End If
        Dim utlSvc As New InovarServices.GLOBAL_.UtilService
        Dim svc As New InovarServices.EnsinoBasico.AlunoService
        Dim svcMorada = svc.Get_DadosMoradaNaturalidade(pkAluno)

        Using reportToPrint As New Relatorios.Alunos.EB022
            Dim Aluno As New InovarDal.DALIDENT.IdentAluno(pkAluno)
            Dim DocId As String

            Dim IdMatricula As Integer = alunoView.Fk_Matricula
            Dim IdTurma As Integer = alunoView.Fk_Turma

            Dim Estrangeiro As Boolean = alunoView.ArtisticoIntegrado
            Dim turmaESP As String = alunoView.DesignacaoNivel
            ' Template whose {0} is filled with the request type. For example, case 2 gives ",
            ' tendo solicitado a anulação da matricula a " followed by DataSituacao.
            Dim Situacao As String = ", tendo solicitado a {0} da matricula a " & alunoView.DataSituacao
            Dim frequenta As String = "frequenta"
            Dim direitoEmitir As Boolean = True

            If Estrangeiro Then
                turmaESP = AlunoSvc.DaNomeCursoDaTurma(IdTurma)
            End If

            ' Situation 2 words the certificate as annulled and 3 as transferred, both in the past
            ' tense and both adding the Situacao sentence. Any other value keeps "frequenta" and
            ' adds no sentence.
            Select Case alunoView.Fk_SituacaoDaMatricula
                Case 2
                    frequenta = "frequentou"
                    Situacao = String.Format(Situacao, "anulação")
                    direitoEmitir = False
                Case 3
                    Dim dadosTransferencia = New InovarServices.EnsinoBasico.MatriculasNovoLayoutService().DaEscolaAntesEDepoisDaTransferencia(IdMatricula)
                    frequenta = "frequentou"
                    ' The destination school is appended only when the second transfer item is
                    ' non-empty.
                    Situacao = String.Format(Situacao, "transferência") & If(dadosTransferencia(1) = "", "", " para: " & dadosTransferencia(1))
                    direitoEmitir = False
            End Select

            Dim formula As New Relatorios.Alunos.EB022.Formula
            formula.NomeChefeSA = data.MyApp.Escola.NomeChefeServicos
            formula.NomeEscola = data.MyApp.Escola.NomeImpressao
            formula.NomeAluno = Aluno.Nome
            formula.NomePai = Aluno.Pai
            formula.NomeMae = Aluno.Mae
            formula.DataNascimento = Aluno.Nascimento.To_ddmmyyyy_ZeroPadded
            formula.CicloEnsino = turmaESP
            formula.NumProcesso = Aluno.NumeroProcesso
            formula.Local = localidadeEscola
            formula.Data = Now.ToLongStringPortuguese
            formula.frequenta = frequenta
            ' Always ends in a full stop; the text is just "." while direitoEmitir stays True.
            formula.Situacao = If(direitoEmitir, "", Situacao) & "."
            formula.ServicoAdmin = data.MyApp.Escola.TipoChefeServicosAdministrativos

            Dim Ano As String = alunoView.NomeAno
            Dim Turma As String = alunoView.Turma

            ' When the student's year differs from the class year, the year moves into the class
            ' label. For example, NomeAno "7º ano" and Turma "A" give Turma "7º A", and Ano
            ' becomes the class year.
            If alunoView.Fk_Ano <> alunoView.Fk_AnoNaTurma Then
                Turma = String.Format("{0}{1}", Ano.Replace("ano", ""), Turma)
                Ano = alunoView.AnoNaTurma
            End If

            formula.Ano = Ano
            formula.Turma = Turma

            ' NumAluno is set only for a numeric order number above zero.
            If IsNumeric(alunoView.NumeroOrdem) Then
                If alunoView.NumeroOrdem > 0 Then formula.NumAluno = ", com o nº de aluno " & alunoView.NumeroOrdem
            End If

            formula.Estrangeiro = svcMorada.Naturalidade.Estrangeiro
            formula.Naturalidade = svcMorada.Naturalidade.NaturalidadePais
            ' Origin text: foreign students get the country, Angola installations get province and
            ' municipality from the student record, and all others get parish and concelho.
            If svcMorada.Naturalidade.Estrangeiro Then
                formula.Morada = "natural de " & svcMorada.Naturalidade.NaturalidadePais

            ElseIf Culture.GetCountry = Culture.Country.Angola Then
                Dim provincia As New InovarDal.DALMISI.Ao_Provincium(Aluno.Fk_Provincia)
                Dim municipio As New InovarDal.DALMISI.Ao_Municipio(Aluno.Fk_Municipio)
                formula.Morada = "na provincia " & provincia.Designacao & ", municipio de " & municipio.Designacao
            Else
                formula.Morada = "na freguesia de " & svcMorada.Naturalidade.Freguesia & ", concelho de " & svcMorada.Naturalidade.Concelho

            End If

            DocId = Aluno.OutroDocIdent
            formula.TipoDocID = New InovarServices.GLOBAL_.UtilService().DaTipoIdentificacao(Aluno.Id_TipoDocIdent, False)
            formula.NumDocID = DocId

            formula.IDRelatorio = NomeReduzidoRelatorio
            reportToPrint.AddSource(formula)

            Me.AddPage(reportToPrint, data.PrePrintConfis.Formato, False)

            ' Added after AddPage, so only students who got a page are logged.
            alunos.Add(Aluno)
        End Using
    End Sub
    Public Sub Finish(data As DTOReport)
        ' Publishes every page added by this run in the format chosen in the dialog.
        _PDF = PublishWithFileName(_send, data.PrePrintConfis, NomeReduzidoRelatorio)

        SaveRGPDLog(alunos)
    End Sub

    Private Sub SaveRGPDLog(alunos As List(Of InovarDal.DALIDENT.IdentAluno))

        For Each Aluno In alunos
            ' Skips empty or unsaved student records. Each remaining student gets its own log
            ' entry with two fields.
            If Aluno IsNot Nothing AndAlso Not Aluno.IsNew Then
                Dim campos As List(Of String) = {"Data de nascimento", "Doc. Ident"}.ToList

                RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.BuildEntidadeFromAluno(Aluno), campos, _entUtilizador))

            End If
        Next

    End Sub

End Class
