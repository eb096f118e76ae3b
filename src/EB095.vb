' Builds the third-cycle habilitation certificate behind a toolbar button, with one page for each
' selected student. Print checks the selection and opens the pre-print dialog with five options.
' Imprime(PrePrintDTO) then runs Generate on a background task, followed by PublishReport.
' Generate clears _idsAlunos and calls the per-student Generate for each student. That method adds
' a page and records the id. PublishReport stores the published bytes in _pdf and passes the
' recorded ids to the RGPD log. The state shared by both stages is _send, set by Print(send), and
' _idsAlunos.
Imports InovarMais.Core
Imports InovarDestaques.App_Helper
Imports Gizmox.WebGUI.Forms
Imports InovarWeb.SharedWeb.RGPD
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarDal.DALIDENT
Imports Relatorios.Alunos.EB095
Imports Relatorios.ENUM

Public Class EB095
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis


    ''' <summary>
    ''' Decides whether PublishReport sends the published report. Print(send) overwrites it, and
    ''' button clicks keep the default True.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until PublishReport has run.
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
            ' Used as the report id on each page and in the RGPD log text.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub New()

        MyBase.New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB095")
        ButtonToolTip = "Certidão Habilitação (3º Ciclo)"
        SetActionToPrintClick(AddressOf Me.Print)

        ' Replaces the list created at the field declaration with a new empty one. Generate clears
        ' it again on every run.
        _idsAlunos = New List(Of Integer)

    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Stored before the flow starts because PublishReport reads it only after the background
        ' task finishes.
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
            ' Every ReportDataNeeded value is mapped to False so that each key exists. Then only
            ' Aluno is switched on.
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each itm As Integer In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(itm) = False
            Next

            dic(ReportDataNeeded.Aluno) = True
            Return dic
        End Get
    End Property

    Private _idsAlunos As New List(Of Integer)

    Private Sub Print()

        Dim MySession As SessionHelper = SessionHelper.GetFromSession()

        ' A run needs the single selected student or at least one enrolment. Otherwise only a
        ' warning is shown.
        If MySession.Report.FK_Aluno = 0 AndAlso MySession.Report.Matriculas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If


        ' The Sim/Não option calls this setter with the user's answer. The resulting flag later
        ' chooses the signature block.
        Dim assinGestao As Action(Of Boolean, PrePrintDTO) = Sub(x As Boolean, opcoes As PrePrintDTO)
                                                                 opcoes.AssinaturaPeloOrgaoGestao = x
                                                             End Sub

        ' Each option is paired with its arguments. The Sim/Não entry carries its label, the
        ' setter and a default of False. The list is turned back into an array for PrePrint.Open.
        Dim opcoesImprimir As List(Of Tuple(Of PrePrint.Opcao, Object())) = New Tuple(Of PrePrint.Opcao, Object())() {
            Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
            Tuple.Create(PrePrint.Opcao.ComGrelha, New Object() {}),
            Tuple.Create(PrePrint.Opcao.DisciplinasComNota, New Object() {}),
            Tuple.Create(PrePrint.Opcao.IncluirRegistoParticipacao, New Object() {}),
            Tuple.Create(PrePrint.Opcao.SimNao, New Object() {"Assinatura pelo orgão de gestão", assinGestao, False})
        }.ToList()


        PrePrint.Open(AddressOf Imprime, opcoesImprimir.ToArray())

    End Sub


    Private Sub Imprime(data As PrePrintDTO)

        Dim rData As New DTOReport() With {.PrePrintConfis = data}

        ' Page generation finishes before publishing starts, so PublishReport sees every recorded
        ' id.
        Call New ASyncTask(300, "", Nothing).Run(
            Sub()
                Generate(rData)
            End Sub,
            Sub()
                PublishReport(rData.PrePrintConfis)
            End Sub
        )

    End Sub

    Private Sub Generate(data As DTOReport)

        ' The list is cleared inside the background task so that ids from earlier runs are not
        ' logged again.
        _idsAlunos.Clear()

        Dim lstStudent = data.MySession.Report.Matriculas.Values.ToList()

        ' Adds the single selected student unless the enrolment list already contains it, which
        ' prevents a duplicate page.
        If Not lstStudent.Contains(data.MySession.Report.FK_Aluno()) Then
            lstStudent.Add(data.MySession.Report.FK_Aluno())
        End If

        For Each pkAluno In lstStudent
            Generate(data, pkAluno)
        Next

    End Sub

    Private Sub Generate(data As DTOReport, pkAluno As Integer)

        ' A student whose table has no rows gets no page and no log entry.
        Dim DT As DataTable = (New InovarServices.EnsinoBasico.ImpressoesService).ImprimirMapa095(pkAluno, data.PrePrintConfis.SoDisciplinasComNotas)

        If DT.Rows.Count = 0 Then
            Exit Sub
        End If

        Dim UtilService As New InovarServices.GLOBAL_.UtilService

        Dim al As New IdentAluno(pkAluno)
        Dim dadosAluno = (New InovarServices.EnsinoBasico.AlunoService).Get_DadosMoradaNaturalidade(pkAluno)

        Dim appHelper = data.MyApp
        Dim sessionHelper = data.MySession

        ' Looks up the enrolment and class for the session's school year. Its situation id drives
        ' the frequenta/frequentou choice below and stays 0 when no enrolment is found.
        Dim MatriculaATurma = (New MatriculasNovoLayoutService).DaMatriculaETurma(al.Pk_IdentAluno, sessionHelper.AnoLectivo.Inteiro, False)

        Dim NPrimeiraMatricula As Integer = 0

        If (MatriculaATurma IsNot Nothing) Then
            NPrimeiraMatricula = MatriculaATurma.Fk_SituacaoDaMatricula
        End If

        Dim _NumDoc_ = al.OutroDocIdent
        Dim _TipoDoc_ = (New InovarServices.GLOBAL_.UtilService).DaTipoIdentificacao(al.Id_TipoDocIdent, False)

        ' These columns are read from the first row only, and the conversions assume non-null
        ' values.
        Dim zFezNivelEnsinoTodo As Boolean = DT.Rows(0)("FezNivelEnsinoTodo")
        Dim zAnoLectivoConclusao As Integer = DT.Rows(0)("AnoLectivoConclusao")
        Dim zMatriculado As Boolean = DT.Rows(0)("Matriculado")
        Dim isPIEF As Boolean = DT.Rows(0)("PIEF")

        Dim zCiclo As String = "o "

        ' A full cycle uses the third-cycle designation, plus the PIEF suffix when set. Otherwise
        ' the last level name is looked up up to the session's school year.
        If zFezNivelEnsinoTodo Then

            zCiclo &= New InovarDal.DALMISI.NivelEnsino(NivelEnsino.CicloEB3).Designacao
            If isPIEF Then
                zCiclo &= " - Percurso PIEF"
            End If


        Else

            zCiclo &= (New MatriculasNovoLayoutService).DaUltimoNomeNivelEnsinoDoAluno(pkAluno, False, sessionHelper.AnoLectivo.Inteiro)

        End If

        Dim zConcluiu_Frequenta As String = ""
        Dim zAnoLetivoConclusao As String = ""
        Dim zAproveitamento9ano As String = ""

        ' ano9 is read before the branches because it also decides whether participation records
        ' are shown.
        Dim ano9 As Integer = DataRows.Try(DT.Rows(0), "AnoLectivo9Ano", 0)  ' ano= 2/3 corresponde ao ano letivo 2011/2012
        ' A completed cycle with a positive conclusion value yields "concluiu", and a value N
        ' prints as "N/N+1".
        If zFezNivelEnsinoTodo AndAlso zAnoLectivoConclusao > 0 Then

            zConcluiu_Frequenta = "concluiu"
            zAnoLetivoConclusao = zAnoLectivoConclusao.ToString & "/" & (zAnoLectivoConclusao + 1).ToString

        ElseIf Not zFezNivelEnsinoTodo AndAlso zAnoLectivoConclusao.IsBetween(1901, sessionHelper.AnoLectivo.Inteiro() - 1) Then

            ' A partial cycle ending between 1901 and one before the session year yields
            ' "frequentou".
            zConcluiu_Frequenta = "frequentou"
            zAnoLetivoConclusao = zAnoLectivoConclusao.ToString & "/" & (zAnoLectivoConclusao + 1).ToString


            Dim ano7 As Integer = DataRows.Try(DT.Rows(0), "AnoLectivo7Ano", 0)  ' ano= 2/3 corresponde ao ano letivo 2011/2012
            Dim ano8 As Integer = DataRows.Try(DT.Rows(0), "AnoLectivo8Ano", 0)  ' ano= 2/3 corresponde ao ano letivo 2011/2012

            ' Each positive year value overwrites the wording, the year text and the cycle text in
            ' turn. Because the checks run in order, ano9 beats ano8 and ano8 beats ano7.
            If ano7 > 0 Then
                zAproveitamento9ano = " com aproveitamento o 7º ano do 3º Ciclo do Ensino Básico"
                zAnoLetivoConclusao = ano7.ToString & "/" & (ano7 + 1).ToString
                zCiclo = ""
            End If

            If ano8 > 0 Then
                zAproveitamento9ano = " com aproveitamento o 8º ano do 3º Ciclo do Ensino Básico"
                zAnoLetivoConclusao = ano8.ToString & "/" & (ano8 + 1).ToString
                zCiclo = ""
            End If


            If ano9 > 0 Then
                zAproveitamento9ano = " com aproveitamento o 9º ano do 3º Ciclo do Ensino Básico"
                zAnoLetivoConclusao = ano9.ToString & "/" & (ano9 + 1).ToString
                zCiclo = ""
            End If


        ElseIf zAnoLectivoConclusao >= sessionHelper.AnoLectivo.Inteiro Then

            ' A conclusion value at or after the session year yields "frequenta". Any situation id
            ' other than 0, 1 or 6 changes it to "frequentou", and a missing enrolment counts as
            ' 0.
            zConcluiu_Frequenta = "frequenta"

            If Not NPrimeiraMatricula.IsIn(0, 1, 6) Then zConcluiu_Frequenta = "frequentou"

            zAnoLetivoConclusao = sessionHelper.AnoLectivo.Texto

        End If

        Dim LstRegistoParticipacao As New List(Of Relatorios.Alunos.EB095.RegistoParticipacao)


        ' Participation records are fetched only when the option was chosen.
        If (data.PrePrintConfis.IncluirRegistoParticipacao) Then

            LstRegistoParticipacao = ImpressoesService.GetDTRegistoParticipacao(pkAluno, data.MyApp.Config.TemProfissional, data.MyApp.Escola_Profissional.Nome, data.MyApp.Config_profissional.AnoCurricular123, True, NivelEnsino.CicloEB3).ToTypedList(Of Relatorios.Alunos.EB095.RegistoParticipacao)

        End If


        ' EFinanciado is checked against the class selected in the session report, so every
        ' student in one run gets the same value. A parish equal to "<Por preencher>" prints
        ' empty. The APROVADO mention appears only for a completed cycle and has no final period.
        ' Trim turns an empty cycle suffix "o " into "o".
        Dim C As New Relatorios.Alunos.EB095.Construtor With {
            .EFinanciado = New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(data.MySession.Report.FK_Turma),
            .AnoLetivoConclusao = "no ano letivo de " & zAnoLetivoConclusao,
            .Ciclo = Trim(zCiclo),
            .ComAproveitamento = zAproveitamento9ano,
            .Concelho = Trim(dadosAluno.Naturalidade.Concelho),
            .ConcelhoEscola = Trim(appHelper.Escola.LocalidadeImpressao),
            .Concluiu_Frequenta = Trim(zConcluiu_Frequenta),
            .DataNascimento = al.Nascimento.To_ddmmyyyy_ZeroPadded,
            .Estrangeiro = dadosAluno.Naturalidade.Estrangeiro,
            .Freguesia = If(Trim(dadosAluno.Naturalidade.Freguesia) = "<Por preencher>", "", Trim(dadosAluno.Naturalidade.Freguesia)),
            .IDRelatorio = NomeReduzidoRelatorio,
            .Mencao = If(zFezNivelEnsinoTodo, ", com a menção de APROVADO", ""),
            .Naturalidade = Trim(dadosAluno.Naturalidade.NaturalidadePais),
            .NomeAluno = Trim(al.Nome),
            .NomeEscola = Trim(appHelper.Escola.NomeImpressao),
            .NomeMae = Trim(al.Mae),
            .NomePai = Trim(al.Pai),
            .NumDoc = _NumDoc_,
            .NumProcAluno = CStr(al.NumeroProcesso),
            .TipoDoc = _TipoDoc_,
            .IncluirRegistosParticipacao = LstRegistoParticipacao.Any AndAlso ano9 > 0
        }


        ' Students without a ninth-year value get an empty record list, matching the
        ' IncluirRegistosParticipacao flag.
        Dim RPs As New List(Of Relatorios.Alunos.EB095.RegistoParticipacao)
        If ano9 > 0 Then
            RPs = LstRegistoParticipacao
        End If
        ' The signature is set after the initializer and does not depend on any of its properties.
        If data.PrePrintConfis.AssinaturaPeloOrgaoGestao Then
            C.CargoServAdmin = data.MyApp.Escola.TipoOrgaoGestao.SafeTrim()
            C.ChefeSAE = data.MyApp.Escola.NomeOrgaoGestao.SafeTrim()
        Else
            C.CargoServAdmin = data.MyApp.Escola.TipoChefeServicosAdministrativos.SafeTrim()
            C.ChefeSAE = data.MyApp.Escola.NomeChefeServicos.SafeTrim()
        End If

        Dim R As New Relatorios.Alunos.EB095.Relatorio(C, RPs)

        ' Maps the table rows to typed Formula objects before they are given to the report as its
        ' source.
        Dim f = DT.ToTypedList(Of Formula)()

        R.AddSource(f)
        R.SetToReport()

        AddPage(R, data.PrePrintConfis.Formato, False)

        ' The id is recorded only after AddPage, so only students who received a page are logged.
        _idsAlunos.Add(pkAluno)

        DT.Dispose()

    End Sub


    Private Sub PublishReport(conf As PrePrintDTO)

        ' Publishes every page added in this run and keeps the bytes for the PDF property.
        _pdf = Publish(_send, conf)

        SaveRGPDLog(_idsAlunos)

    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))

        ' Nothing is logged when no page was produced. The log records the two sensitive data
        ' categories printed, the caller IP, both report names, the distinct student entities and
        ' the current user.
        If idsAlunos.HasItems() Then
            Dim dadosUtilizados = New List(Of String) From {
                "Data de nascimento",
               "Doc. Ident"
            }

            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(Web.UI.General.GetCallerIP(Me), $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}", InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList()), dadosUtilizados, RGPD_Helper.GetEntidadeUtilizador()))
        End If

    End Sub

End Class
