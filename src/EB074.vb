' Prints a certificate report ("Certidão Habilitação (1º Ciclo)") for one or more pupils and logs
' the access to personal data. A click checks that a pupil or enrolments are selected and opens
' the pre-print dialog with format, participation-record and yes/no signature options.
' Imprime(PrePrintDTO) runs Generate asynchronously, which calls Imprime(pupil, data) once per
' pupil to add a page and record the id in iDsAlunos. Finish then publishes the pages into PDF and
' saves an RGPD log for the recorded ids.
Imports sp = InovarServices.GLOBAL_
Imports sd = InovarServices.EnsinoBasico
Imports imp = InovarServices.EnsinoBasico.Impressao
Imports dal = InovarDal
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices.GLOBAL_

Public Class EB074
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Passed to PublishWithFileName in Finish; keeps the last value given by Print(send), True
    ''' until that is called.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    ''' <summary>
    ''' Ids of pupils that got a page; filled by Imprime and read by SaveRGPD, and not cleared
    ''' between runs of the same button.
    ''' </summary>
    Private iDsAlunos As List(Of Integer) = New List(Of Integer)
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB074")
        ButtonToolTip = "Certidão Habilitação (1º Ciclo)"
        SetActionToPrintClick(AddressOf Print)
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As sd.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim l = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                Dim v As ReportDataNeeded = CType(item, ReportDataNeeded)
                l(v) = False
            Next
            ' Only Aluno is flagged as needed.
            l(ReportDataNeeded.Aluno) = True
            Return l
        End Get
    End Property

    Private Sub Print()
        Dim s As SessionHelper = SessionHelper.GetFromSession
        ' Stops with a warning when neither FK_Aluno nor any enrolment is selected.
        If s.Report.FK_Aluno = 0 AndAlso s.Report.Matriculas.Count = 0 Then MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno) : Exit Sub
        ' The setter copies a yes/no answer into AssinaturaPeloOrgaoGestao of the options it
        ' receives; it is handed to the dialog with its label and a False default.
        Dim setAssinatura As Action(Of Boolean, PrePrintDTO) = Sub(x, opcoes) opcoes.AssinaturaPeloOrgaoGestao = x
        PrePrint.Open(AddressOf Imprime,
                      Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.IncluirRegistoParticipacao, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.SimNao, New Object() {"Assinatura pelo orgão de gestão", setAssinatura, False}))
    End Sub
    Private Sub Generate(data As DTOReport)
        ' Matriculas values are pupil ids, as they are compared with FK_Aluno below.
        Dim l = data.MySession.Report.Matriculas.Values.ToList
        ' The selected pupil is added only if set and absent, so no pupil gets two certificates.
        If data.MySession.Report.FK_Aluno <> 0 AndAlso Not l.Contains(data.MySession.Report.FK_Aluno) Then
            l.Add(data.MySession.Report.FK_Aluno)
        End If
        For Each a In l
            Imprime(a, data)
        Next
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Dim dt As New DTOReport With {.PrePrintConfis = data}
        Dim t As New ASyncTask(300, "", Nothing)
        ' Generate runs as the task's work and Finish afterwards, both over the same DTOReport
        ' holding the dialog options.
        t.Run(Sub() Generate(dt), Sub() Finish(dt))
    End Sub

    Private Sub Imprime(pkAluno As Integer, data As DTOReport)
        Dim dataR = New imp.EB074().Listar(pkAluno)

        ' A pupil with no certificate row gets no page and is not logged for RGPD.
        If dataR.Rows.Count = 0 Then Return

        'Obter Local de Nascimento do Aluno

        Dim serviceUtil As New UtilService
        Dim Ia As New dal.DALIDENT.IdentAluno(pkAluno)
        Dim Dados_Morada_Naturalidade As InovarServices.DALDTOs.DTOMoradaNaturalidadeAluno = (New sd.AlunoService).Get_DadosMoradaNaturalidade(pkAluno)

        Using rpt As New Relatorios.Alunos.EB074.Relatorio()
            Dim f As New Relatorios.Alunos.EB074.Construtor

            ' With the signature option, the management body's name and type sign; otherwise the
            ' head of administrative services does.
            If data.PrePrintConfis.AssinaturaPeloOrgaoGestao Then
                f.ChefeSA = data.MyApp.Escola.NomeOrgaoGestao
                f.CargoServicosAdmin = data.MyApp.Escola.TipoOrgaoGestao
            Else
                f.ChefeSA = data.MyApp.Escola.NomeChefeServicos
                f.CargoServicosAdmin = data.MyApp.Escola.TipoChefeServicosAdministrativos
            End If

            f.Escola = data.MyApp.Escola.NomeImpressao
            f.NomeAluno = Ia.Nome
            f.NomePai = Ia.Pai
            f.NomeMae = Ia.Mae
            f.DataNascimento = Ia.Nascimento.To_ddmmyyyy_ZeroPadded

            ' The placeholder freguesia text is printed as empty.
            f.freguesia = If(Dados_Morada_Naturalidade.Naturalidade.Freguesia = "<Por preencher>", "", Dados_Morada_Naturalidade.Naturalidade.Freguesia)
            f.concelho = Dados_Morada_Naturalidade.Naturalidade.Concelho
            f.ConcelhoEscola = data.MyApp.Escola.LocalidadeImpressao
            f.NumProcesso = Ia.NumeroProcesso

            ' Only the first row is read, for whole-level completion, conclusion year and the PIEF
            ' flag.
            Dim fez_todo As Boolean = dataR.Rows(0)("FezNivelEnsinoTodo")
            Dim ano_conclusao As Integer = dataR.Rows(0)("AnoLectivoConclusao")
            Dim PIEF As Boolean = dataR.Rows(0)("PIEF")

            ' A fully completed level prints the designation of level 2, plus the PIEF suffix when
            ' flagged; otherwise the pupil's last level name from the enrolment service.
            Dim txt_Ciclo As String = "o "
            If fez_todo Then
                txt_Ciclo &= New dal.DALMISI.NivelEnsino(2).Designacao
                If PIEF Then
                    txt_Ciclo &= " - Percurso PIEF"
                End If
            Else
                txt_Ciclo &= (New sd.MatriculasNovoLayoutService).DaUltimoNomeNivelEnsinoDoAluno(pkAluno, False)
            End If

            Dim txt_Concluiu_Frequenta As String = ""
            Dim txt_AnoLetivoConcluso As String = ""
            Dim txt_Com_Aproveitamento = ""
            Dim AnoLectivo4Ano = dataR.Rows(0).Try("AnoLectivo4Ano", 0)
            ' For example, fez_todo with conclusion year 2020 prints "concluiu" and "2020/2021";
            ' without fez_todo, a year inside the range gives "frequentou" and the same text, and
            ' a year at or above the current one gives "frequenta" and the current year text. A
            ' conclusion year of 0 leaves both texts empty.
            If fez_todo AndAlso ano_conclusao > 0 Then
                txt_Concluiu_Frequenta = "concluiu"
                txt_AnoLetivoConcluso = $"{ano_conclusao}/{ano_conclusao + 1}"

            ElseIf Not fez_todo AndAlso ano_conclusao.IsBetween(1901, data.MySession.AnoLectivo.Inteiro - 1) Then
                txt_Concluiu_Frequenta = "frequentou"
                txt_AnoLetivoConcluso = $"{ano_conclusao}/{ano_conclusao + 1}"
                ' No ano letivo de 2017/2018 um aluno concluiu o 1º CEB, e fez parte do percurso no segundo ano de 2018/2019 nao concluindo o nivel de ensino
                If AnoLectivo4Ano > 0 Then
                    txt_Com_Aproveitamento = " com aproveitamento o 1º Ciclo do Ensino Básico"
                    txt_AnoLetivoConcluso = $"{AnoLectivo4Ano}/{AnoLectivo4Ano + 1}"
                    txt_Ciclo = ""
                End If

            ElseIf ano_conclusao >= data.MySession.AnoLectivo.Inteiro Then
                txt_Concluiu_Frequenta = "frequenta"
                txt_AnoLetivoConcluso = data.MySession.AnoLectivo.Texto
            End If

            ' Registos Participação
            Dim lstRegistos As New List(Of Relatorios.Alunos.EB074.RegistoParticipacao)
            ' Records are fetched only when the option was chosen, yet they reach the report and
            ' are flagged for printing only when AnoLectivo4Ano is above zero; otherwise an empty
            ' list is passed.
            If data.PrePrintConfis.IncluirRegistoParticipacao Then
                lstRegistos = sd.ImpressoesService.GetDTRegistoParticipacao(pkAluno,
                                                                            data.MyApp.Config.TemProfissional,
                                                                            data.MyApp.Escola_Profissional.Nome,
                                                                            data.MyApp.Config_profissional.AnoCurricular123,
                                                                            True, 2).ToTypedList(Of Relatorios.Alunos.EB074.RegistoParticipacao)

            End If

            Dim nDocumento = Ia.OutroDocIdent
            f.TipoDocID = serviceUtil.DaTipoIdentificacao(Ia.Id_TipoDocIdent, False)
            f.NumDocID = nDocumento
            f.ComAproveitamento = txt_Com_Aproveitamento
            f.Concluiu_Frequenta = txt_Concluiu_Frequenta
            ' An empty year text still prints the fixed prefix.
            f.AnoLetivoConclusao = $"no ano letivo de {txt_AnoLetivoConcluso}"
            f.Ciclo = txt_Ciclo
            ' APROVADO is stated only for a pupil who completed the whole level.
            f.Mencao = If(fez_todo, ", com a menção de APROVADO.", ".")
            f.Estrangeiro = Dados_Morada_Naturalidade.Naturalidade.Estrangeiro
            f.Naturalidade = Dados_Morada_Naturalidade.Naturalidade.NaturalidadePais
            f.IncluirRegistosParticipacao = lstRegistos.Any AndAlso AnoLectivo4Ano > 0
            Dim lstRegistoEscola As New List(Of Relatorios.Alunos.EB074.RegistoParticipacao)
            If AnoLectivo4Ano > 0 Then
                lstRegistoEscola = lstRegistos
            End If

            rpt.SetFormula(f, lstRegistoEscola)
            'End Configuração do Formula

            rpt.SetToReport(dataR)
            AddPage(rpt, data.PrePrintConfis.Formato, False)
            ' The id is recorded only after its page has been added, so the log lists only printed
            ' pupils.
            iDsAlunos.Add(pkAluno)

        End Using 'rpt

        dataR.Dispose()
    End Sub

    Private Sub Finish(data As DTOReport)
        _pdf = PublishWithFileName(_send, data.PrePrintConfis, Me.NomeReduzidoRelatorio)

        ' Gravações relativas à RGPD
        SaveRGPD(iDsAlunos)

    End Sub

    Private Sub SaveRGPD(IDAlunos As List(Of Integer))
        ' Writes one log only when ids exist, naming birth date and identity document as the
        ' fields shown, with the caller IP, the current user and entities for the distinct pupil
        ' ids.
        If InovarServices.Extensions.HasItems(IDAlunos) Then
            Dim campos = {"Data de nascimento", "Doc. Ident"}
            Dim log = RGPD_Helper.BuildLog(Me.GetCallerIP, $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}", InovarServices.RGPD_Helper.GetEntidadeFromAlunos(iDsAlunos.Distinct.ToList), campos.ToList, RGPD_Helper.GetEntidadeUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub
End Class
