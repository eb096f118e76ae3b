' Builds the second-cycle habilitation certificate behind a toolbar button, with one page for each
' selected student. A click, or Print(send), runs the parameterless Print. That method checks that
' a student is selected and opens the pre-print options dialog. The chosen options come back to
' Imprime(PrePrintDTO), which runs Generate on a background task and then Finish. Generate adds
' one page per student through the per-student Imprime and records each printed id in iDsAlunos.
' Finish then publishes the pages into _pdf and logs RGPD access for those ids, so the list must
' be complete before Finish runs.
Imports Relatorios.ENUM
Imports Relatorios.Alunos.EB094
Imports InovarMais.Core
Imports InovarDestaques.App_Helper
Imports Gizmox.WebGUI.Forms
Imports InovarWeb.SharedWeb.RGPD
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarDal.DALIDENT

Public Class EB094
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Decides whether the published report is sent. Print(send) sets it, and only Finish reads it.
    ''' Clicks on the button keep the default True.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes that Finish publishes. It stays Nothing until a print run has finished.
    ''' </summary>
    Private _pdf() As Byte
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Runs the button text through the certification helper a second time. The result is
            ' used as the report id on every page, as the published file name and in the RGPD log.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property
    Public Sub New()

        MyBase.New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB094")
        ButtonToolTip = "Certidão Habilitação (2º Ciclo)"
        ' Wires the button click to the parameterless Print, so clicks and Print(send) run the
        ' same flow.
        SetActionToPrintClick(AddressOf Me.Print)

    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The flag is stored before the flow starts because Finish reads it only after the
        ' background generation has ended.
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Returns an empty array, so this report declares no teaching level.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is first mapped to False so that callers find each key
            ' present. Afterwards only Aluno is switched on.
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each itm As Integer In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(itm) = False
            Next

            dic(ReportDataNeeded.Aluno) = True
            Return dic
        End Get
    End Property

    ''' <summary>
    ''' Holds the ids of students that actually received a page in the current run. Finish passes
    ''' them to the RGPD log.
    ''' </summary>
    Private iDsAlunos As New List(Of Integer)


    Private Sub Print()

        Dim MySession As SessionHelper = SessionHelper.GetFromSession()

        ' A run needs the single selected student or at least one enrolment. With neither, a
        ' warning is shown and the dialog does not open.
        If MySession.Report.FK_Aluno = 0 AndAlso MySession.Report.Matriculas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        ' This setter is given to the Sim/Não option, so the answer from the dialog lands in
        ' AssinaturaPeloOrgaoGestao. That flag later decides whose role and name sign the
        ' certificate.
        Dim assinGestao As Action(Of Boolean, PrePrintDTO) = Sub(x As Boolean, opcoes As PrePrintDTO)
                                                                 opcoes.AssinaturaPeloOrgaoGestao = x
                                                             End Sub

        ' The PrePrintDTO overload of Imprime is the callback. The Sim/Não entry carries its
        ' label, the setter and a default of False.
        PrePrint.Open(AddressOf Imprime, {
                            Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
                            Tuple.Create(PrePrint.Opcao.ComGrelha, New Object() {}),
                            Tuple.Create(PrePrint.Opcao.DisciplinasComNota, New Object() {}),
                            Tuple.Create(PrePrint.Opcao.IncluirRegistoParticipacao, New Object() {}),
                            Tuple.Create(PrePrint.Opcao.SimNao, New Object() {"Assinatura pelo orgão de gestão", assinGestao, False})
                            }
                      )

    End Sub


    Private Sub Generate(data As DTOReport)

        ' Students are the enrolment values plus the single selected student. The Contains check
        ' stops that student from being printed twice when the list already holds it.
        Dim lstStudent = data.MySession.Report.Matriculas.Values.ToList()

        If Not lstStudent.Contains(data.MySession.Report.FK_Aluno()) Then
            lstStudent.Add(data.MySession.Report.FK_Aluno())
        End If

        For Each pkAluno In lstStudent
            Imprime(pkAluno, data)
        Next

    End Sub


    Private Sub Imprime(data As PrePrintDTO)

        Dim rData As New DTOReport() With {.PrePrintConfis = data}
        ' The list is cleared before the task starts, so ids from an earlier run are not logged
        ' again.
        iDsAlunos.Clear()

        ' Generate runs first and Finish second, so publishing and logging see every page the loop
        ' added.
        Call New ASyncTask(300, "", Nothing).Run(
            Sub()
                Generate(rData)
            End Sub,
            Sub()
                Finish(rData.PrePrintConfis)
            End Sub
        )

    End Sub

    Private Sub Imprime(pkAluno As Integer, data As DTOReport)

        ' Loads one table per student. A table with no rows skips the student, who then gets
        ' neither a page nor a log entry.
        Dim DT As DataTable = (New InovarServices.EnsinoBasico.ImpressoesService).ImprimirMapa094(pkAluno, data.PrePrintConfis.SoDisciplinasComNotas)

        If DT.Rows.Count = 0 Then
            Exit Sub
        End If

        Dim UtilService As New InovarServices.GLOBAL_.UtilService

        Dim al As New IdentAluno(pkAluno)
        Dim dadosAluno = (New InovarServices.EnsinoBasico.AlunoService).Get_DadosMoradaNaturalidade(pkAluno)

        Dim C As New Relatorios.Alunos.EB094.Construtor
        ' The signature uses the management body's role and name when the dialog option was
        ' answered yes. Otherwise it uses the head of administrative services.
        If data.PrePrintConfis.AssinaturaPeloOrgaoGestao Then
            C.CargoServAdmin = data.MyApp.Escola.TipoOrgaoGestao.SafeTrim()
            C.ChefeSAE = data.MyApp.Escola.NomeOrgaoGestao.SafeTrim()
        Else
            C.CargoServAdmin = data.MyApp.Escola.TipoChefeServicosAdministrativos.SafeTrim()
            C.ChefeSAE = data.MyApp.Escola.NomeChefeServicos.SafeTrim()
        End If

        C.NomeEscola = data.MyApp.Escola.NomeImpressao.Trim
        C.NomeAluno = al.Nome.Trim

        C.NomePai = Trim(al.Pai)
        C.NomeMae = Trim(al.Mae)

        C.DataNascimento = al.Nascimento.To_ddmmyyyy_ZeroPadded

        ' A parish that trims to the placeholder "<Por preencher>" prints empty. Any other value
        ' keeps its untrimmed text with angle brackets removed, so "<abc>" prints as "abc".
        C.Freguesia = If(dadosAluno.Naturalidade.Freguesia.Trim = "<Por preencher>", "", dadosAluno.Naturalidade.Freguesia).Replace("<", "").Replace(">", "")
        C.Concelho = dadosAluno.Naturalidade.Concelho.Trim
        C.ConcelhoEscola = data.MyApp.Escola.LocalidadeImpressao
        C.ComGrelha = data.PrePrintConfis.ComGrelha

        C.TipoDoc = (New InovarServices.GLOBAL_.UtilService).DaTipoIdentificacao(al.Id_TipoDocIdent, False)
        C.NumDoc = al.OutroDocIdent
        C.NumProcAluno = al.NumeroProcesso.ToString

        ' These columns are read from the first row only, and the conversions assume they hold
        ' non-null values.
        Dim zFezNivelEnsinoTodo As Boolean = DT.Rows(0)("FezNivelEnsinoTodo")
        Dim zAnoLectivoConclusao As Integer = DT.Rows(0)("AnoLectivoConclusao")
        Dim isPIEF As Boolean = DT.Rows(0)("PIEF")

        ' The cycle text starts with the article "o ". A full cycle appends the level designation,
        ' plus the PIEF suffix when set. Otherwise it appends the student's last level name.
        Dim zCiclo As String = "o "

        If zFezNivelEnsinoTodo Then

            zCiclo &= New InovarDal.DALMISI.NivelEnsino(NivelEnsino.CicloEB2_3).Designacao
            If isPIEF Then
                zCiclo &= " - Percurso PIEF"
            End If

        Else

            zCiclo &= (New MatriculasNovoLayoutService).DaUltimoNomeNivelEnsinoDoAluno(pkAluno, False)

        End If

        Dim zConcluiu_Frequenta As String = ""
        Dim zAnoLetivoConclusao As String = ""
        Dim zAproveitamento7ano As String = ""

        Dim ano6 As Integer = DataRows.Try(DT.Rows(0), "AnoLectivo6Ano", 0)  ' ano= 2/3 corresponde ao ano letivo 2011/2012

        ' A completed cycle with a positive conclusion value yields "concluiu". A year value N
        ' prints as "N/N+1", so 20 becomes "20/21".
        If zFezNivelEnsinoTodo AndAlso zAnoLectivoConclusao > 0 Then

            zConcluiu_Frequenta = "concluiu"
            zAnoLetivoConclusao = zAnoLectivoConclusao.ToString & "/" & (zAnoLectivoConclusao + 1).ToString

        ElseIf Not zFezNivelEnsinoTodo AndAlso zAnoLectivoConclusao.IsBetween(1901, data.MySession.AnoLectivo.Inteiro() - 1) Then

            ' A partial cycle ends here when its year lies between 1901 and one before the session
            ' year. For session year S, a value of S-2 qualifies.
            zConcluiu_Frequenta = "frequentou"
            zAnoLetivoConclusao = zAnoLectivoConclusao.ToString & "/" & (zAnoLectivoConclusao + 1).ToString

            Dim ano5 As Integer = DataRows.Try(DT.Rows(0), "AnoLectivo5Ano", 0)  ' ano= 2/3 corresponde ao ano letivo 2011/2012

            ' A fifth- or sixth-year value replaces the wording with "com aproveitamento" plus
            ' that year, uses that year's N/N+1 text and clears the cycle text. ano6 is checked
            ' last, so it wins when both values are set.
            If ano5 > 0 Then
                zAproveitamento7ano = " com aproveitamento o 5º ano do 2º Ciclo do Ensino Básico"
                zAnoLetivoConclusao = ano5.ToString & "/" & (ano5 + 1).ToString
                zCiclo = ""
            End If


            If ano6 > 0 Then ' ano= 2/3 corresponde ao ano letivo 2011/2012
                zAproveitamento7ano = " com aproveitamento o 6º ano do 2º Ciclo do Ensino Básico"
                zAnoLetivoConclusao = ano6.ToString & "/" & (ano6 + 1).ToString
                zCiclo = ""
            End If


        ElseIf zAnoLectivoConclusao >= data.MySession.AnoLectivo.Inteiro Then

            ' A conclusion value at or after the session year prints as "frequenta" with the
            ' session's year text. When no branch matches, both strings stay empty.
            zConcluiu_Frequenta = "frequenta"
            zAnoLetivoConclusao = data.MySession.AnoLectivo.Texto

        End If

        Dim LstRegistoParticipacao As New List(Of Relatorios.Alunos.EB094.RegistoParticipacao)


        ' Participation records are fetched only when the dialog option asked for them.
        If (data.PrePrintConfis.IncluirRegistoParticipacao) Then

            LstRegistoParticipacao = ImpressoesService.GetDTRegistoParticipacao(pkAluno, data.MyApp.Config.TemProfissional, data.MyApp.Escola_Profissional.Nome, data.MyApp.Config_profissional.AnoCurricular123, True, NivelEnsino.CicloEB2_3).ToTypedList(Of Relatorios.Alunos.EB094.RegistoParticipacao)
        End If

        C.ComAproveitamento = zAproveitamento7ano
        C.Concluiu_Frequenta = zConcluiu_Frequenta
        C.AnoLetivoConclusao = "no ano letivo de " & zAnoLetivoConclusao
        C.Ciclo = zCiclo

        ' Only a completed cycle carries the APROVADO mention. Every other case ends the sentence
        ' with a bare period.
        C.Mencao = If(zFezNivelEnsinoTodo, ", com a menção de APROVADO.", ".")

        C.Estrangeiro = dadosAluno.Naturalidade.Estrangeiro
        C.Naturalidade = dadosAluno.Naturalidade.NaturalidadePais.Trim

        ' Participation records are shown only for students with a sixth-year value. For anyone
        ' else the report receives an empty list.
        C.IncluirRegistosParticipacao = LstRegistoParticipacao.Any() AndAlso ano6 > 0
        Dim RPs As New List(Of Relatorios.Alunos.EB094.RegistoParticipacao)
        If ano6 > 0 Then
            RPs = LstRegistoParticipacao
        End If
        C.IDRelatorio = Me.NomeReduzidoRelatorio

        ' The report object is disposed after its page is added. The id is recorded only once
        ' AddPage returns, so an exception before that point leaves the student out of the log.
        Using R As New Relatorios.Alunos.EB094.Relatorio(C, RPs)

            R.AddSource(DT)
            R.SetToReport()

            AddPage(R, data.PrePrintConfis.Formato, False)

            iDsAlunos.Add(pkAluno)

        End Using

        DT.Dispose()

    End Sub

    Private Sub Finish(data As PrePrintDTO)

        ' Publishes every page added in this run under the short report name and keeps the bytes
        ' for the PDF property.
        Me._pdf = PublishWithFileName(Me._send, data, Me.NomeReduzidoRelatorio)

        SaveRGPD(iDsAlunos)

    End Sub

    Private Sub SaveRGPD(idsAlunos As IEnumerable(Of Integer))

        ' Nothing is logged when no student received a page. The log records the two sensitive
        ' data categories the certificate prints, the caller IP, both report names, the distinct
        ' student entities and the current user.
        If idsAlunos.HasItems() Then
            Dim dadosUtilizados = New List(Of String) From {
                "Data de nascimento",
               "Doc. Ident"
            }

            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(Web.UI.General.GetCallerIP(Me), $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}", InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList), dadosUtilizados, RGPD_Helper.GetEntidadeUtilizador()))
        End If

    End Sub

End Class
