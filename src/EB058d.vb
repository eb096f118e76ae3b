' Builds the class list for enrolment renewal in a background task, for the selected classes, when
' the school is in its final assessment moment. Print gates on the period and on a class being
' chosen, then opens the pre-print dialog. Imprime resolves the class ids and, for semester
' schools, narrows them to classes in the last moment. It packs them with the dialog choices and
' caller IP into a MyData, which ImprimeAsync hands to Generate and then Send. Generate passes the
' IP and user entity to the print engine, so this class keeps no RGPD fields of its own.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Web.Extensions
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports Relatorios.Alunos

Public Class EB058d
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    Private _send As Boolean = True
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF

    ''' <summary>
    ''' Carries the dialog choices, caller IP and class ids into the background task, so Generate
    ''' and Send need no shared fields.
    ''' </summary>
    Private Class MyData
        Public Property DTO As DTOReport
        Public Property IdsTurmas As List(Of Integer) = New List(Of Integer)
    End Class

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB058d")
        ButtonToolTip = "Relação de turma (renovação de matrícula)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.PrimeiroCicloDoEnsinoBasico,
            NivelEnsino.SegundoCicloDoEnsinoBasico,
            NivelEnsino.TerceiroCicloDoEnsinoBasico}
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim needs = New Dictionary(Of ReportDataNeeded, Boolean)
            Dim d = GetType(ReportDataNeeded)

            For Each value As ReportDataNeeded In [Enum].GetValues(d)
                needs(value) = False
            Next

            needs(ReportDataNeeded.Turma) = True
            needs(ReportDataNeeded.Turmas) = True

            Return needs
        End Get
    End Property

    Private Sub Print()
        Dim sh = SessionHelper.GetFromSession
        ' For schools without semesters, only period 3 is allowed; this check runs before the
        ' class check, so outside period 3 the class warning never shows.
        If EnsinoBasico.Vars.SingularCases.EscolaUsaSemestresComAcessoSession = False AndAlso sh.AnoLectivo.Periodo <> 3 Then
            MyMsg.W(MyMsg.MyWarnings.ORelatorioSoEstaDisponivelParaO3oPeriodo)
        ElseIf sh.Report.FK_Turma = 0 AndAlso sh.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Else
            PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.DiaCalculoIdade, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.NomeAlunoAbreviado)
        End If
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Dim sh = SessionHelper.GetFromSession
        ' Selected classes come first; FK_Turma is used only when none are selected, e.g. empty
        ' Turmas with FK_Turma 42 gives [42].
        Dim idsTurmas = sh.Report.Turmas.Keys.ToList
        If Not idsTurmas.Any AndAlso sh.Report.FK_Turma <> 0 Then idsTurmas.Add(CInt(sh.Report.FK_Turma))
        Dim model As New MyData With {
            .DTO = New DTOReport With {
                .PrePrintConfis = data,
                .IP = UI.General.GetCallerIP(Me)
                },
            .IdsTurmas = idsTurmas
        }

        ' Three outcomes: no class in the last moment warns and stops, some in it asks to continue
        ' with only those, and all in it falls through to normal generation.
        If EnsinoBasico.Vars.SingularCases.EscolaUsaSemestresComAcessoSession Then
            Dim s As String = "O relatório só está disponível para o último momento letivo."
            Dim idsTurmasNo3Periodo = Semestres.MomentosAvaliacaoHelper.GetIdsTurmasNo3Periodo(idsTurmas)

            If Not idsTurmasNo3Periodo.Any Then
                MyMsg.W(s)
                Exit Sub
            ElseIf idsTurmasNo3Periodo.Count <> idsTurmas.Count Then
                ' The filtered list is stored before the prompt, so the Yes handler generates only
                ' those classes, e.g. 2 of 3 selected.
                model.IdsTurmas = idsTurmasNo3Periodo
                s &= Environment.NewLine & "Algumas das turmas selecionadas não se encontram nesse momento, por isso o documento correspondente não será gerado." &
                            Environment.NewLine & Environment.NewLine & "Pretende continuar?"
                MyMsg.YN(s, Sub() ImprimeAsync(model))
                Exit Sub
            End If
        End If

        ImprimeAsync(model)
    End Sub

    Private Sub ImprimeAsync(dto As MyData)
        Dim task As ASyncTask = New ASyncTask(300)
        ' Send publishes the pages that Generate adds, so it must run after Generate with the same
        ' model.
        task.Run(AddressOf Generate, dto, AddressOf Send, dto)
    End Sub

    Private Sub Send(data As MyData)
        _pdf = PublishWithFileName(_send, data.DTO.PrePrintConfis, NomeReduzidoRelatorio)
    End Sub

    Private Sub Generate(model As MyData)
        Dim dto = model.DTO
        Dim printEngine As Impressao.EB058D = New Impressao.EB058D()
        ' The configured order is applied in sequence: the default is by class-book position,
        ' NumPautaTurmaProcesso switches to PauteInt, and OrdenarPautaAlfabeticamente overrides
        ' both.
        Dim orderBy As Impressao.SortBy = Impressao.SortBy.AlunoPelaPauta
        If dto.MyApp.Config.NumPautaTurmaProcesso Then
            orderBy = Impressao.SortBy.PauteInt
        End If
        If dto.MyApp.Config.OrdenarPautaAlfabeticamente Then
            orderBy = Impressao.SortBy.AlunoPorOrdemAlfabetica
        End If
        Dim i As Impressao.EB058D.Input = New Impressao.EB058D.Input() With {
            .Id = NomeReduzidoRelatorio,
            .ContentType = dto.PrePrintConfis.Formato,
            .TurmasId = model.IdsTurmas,
            .ShortName = dto.PrePrintConfis.NomeAbreviado,
            .OrderBy = orderBy,
            .DiaCalculoIdade = dto.PrePrintConfis.DiaCalculoIdade
        }

        Dim reportHeader As String = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"
        ' The user entity is resolved from the DTO's session user; the engine receives the IP and
        ' view header and returns the page to add.
        AddPage(printEngine.Print(i, dto.IP, "InovarAlunos", reportHeader, RGPD_Helper.GetEntidadeUtilizador(dto.MySession.User)))
    End Sub

End Class
