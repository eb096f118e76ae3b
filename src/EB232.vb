' Prints an annual evaluation record for a turma, with one PDF page per student. Print checks that
' a turma is chosen and that the current period is 3, using the active moment for semester turmas.
' It then opens the PrePrint dialog with four yes/no options and an all-students option, passing
' StartPrinting as the callback. StartPrinting builds the Dados request, resolves the turma's
' display strings and runs StartPrint and FinishPrint through ASyncTask. StartPrint lists one
' Formula per student, adds one page each through GeraRelatorioAluno, and logs RGPD access when
' guardian addresses are shown. The field _idsEncEdu is the state shared between Print and
' StartPrint.
Imports Telerik.Reporting
Imports InovarServices
Imports Relatorios.Alunos
Imports InovarMais.Core.Shared

Public Class EB232 : Inherits ButtonTelerik : Implements IAmReportButton : Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Defaults to True and is overwritten by Print(send) before the print runs; FinishPrint passes
    ''' it to PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True

    Private _pdf() As Byte
    ''' <summary>
    ''' Collects the guardian id (PK_EncEdc) of each printed student while addresses are included.
    ''' It is recreated at the start of every Print, so ids from an earlier run are not logged
    ''' again.
    ''' </summary>
    Private _idsEncEdu As List(Of Integer)

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB232")
        ButtonToolTip = "Registo anual de avaliações"
        SetActionToPrintClick(AddressOf Print)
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

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim temp As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each i As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                temp(i) = False
            Next

            ' Only Turma, Aluno and Alunos are marked as needed; every other ReportDataNeeded
            ' value stays False.
            temp(ReportDataNeeded.Turma) = True
            temp(ReportDataNeeded.Aluno) = True
            temp(ReportDataNeeded.Alunos) = True

            Return temp
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private Sub Print()
        Dim SH = SessionHelper.GetFromSession()

        ' The RGPD context is set before any validation, using the user's entity and the two
        ' report names joined by a space, for example "EB232 Registo anual de avaliações".
        RGPD_SetDados(RGPD_Helper.GetEntidadeUtilizador, String.Concat(NomeReduzidoRelatorio, " ", NomeExtensoRelatorio))

        _idsEncEdu = New List(Of Integer)

        ' A FK_Turma of 0 means no turma is selected, so the user is warned and nothing is
        ' printed.
        If SH.Report.FK_Turma = 0 Then
            MyMsg.W("Não indicou a turma que pretende imprimir.", "Impressões")
            Return
        End If

        Dim mH = New Semestres.MomentosDeAvaliacaoHelper(SH.Report.FK_Turma, AppItem.Alunos, True, 0)

        Dim periodo As Integer

        ' For semester turmas the active moment's PeriodoClassico is used; with no active moment
        ' the period becomes 0, which then fails the check below. Other turmas use the session's
        ' period.
        If mH.TurmaUsaSemestres Then
            Dim momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo = mH.GetMomentoAtivo
            periodo = If(momento Is Nothing, 0, momento.PeriodoClassico)
        Else
            periodo = SH.AnoLectivo.Periodo
        End If

        ' Only period 3 passes. For example, a turma in period 2, or a semester turma without an
        ' active moment, gets this warning and stops.
        If Not periodo = 3 Then
            MyMsg.W("Este documento só pode ser criado no momento letivo terminal.", "Impressões")
            Return
        End If

        ' Each lambda copies one Boolean answer into its own PrePrintDTO flag; they are handed to
        ' PrePrint inside the option list below.
        Dim acaoSintesesDisciplinas As Action(Of Boolean, PrePrintDTO) = Sub(v As Boolean, ops As PrePrintDTO)
                                                                             ops.IncluirSintesesDisciplinas = v
                                                                         End Sub
        Dim acaoSintesesGlobais As Action(Of Boolean, PrePrintDTO) = Sub(v As Boolean, ops As PrePrintDTO)
                                                                         ops.IncluirSintesesGlobais = v
                                                                     End Sub
        Dim acaoDominios As Action(Of Boolean, PrePrintDTO) = Sub(v As Boolean, ops As PrePrintDTO)
                                                                  ops.MostraDominio = v
                                                              End Sub
        Dim acaoMorada As Action(Of Boolean, PrePrintDTO) = Sub(v As Boolean, ops As PrePrintDTO)
                                                                ops.ComMorada = v
                                                            End Sub

        Dim opcoesImpressao As Tuple(Of PrePrint.Opcao, Object())() = {
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.IncluirSintesesDisciplinas, New Object() {"Incluir sínteses das disciplinas?", acaoSintesesDisciplinas, False}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.IncluirSintesesGlobais, New Object() {"Incluir sínteses globais?", acaoSintesesGlobais, False}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.SimNao, New Object() {"Incluir domínios e parâmetros?", acaoDominios, False}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComMorada, New Object() {"Com morada?", acaoMorada, True}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TodosAlunos, New Object() {})
        }

        ' Print ends here; printing continues in StartPrinting, which PrePrint receives as its
        ' callback along with the options.
        PrePrint.Open(AddressOf StartPrinting, opcoesImpressao)

    End Sub

    Private Sub StartPrinting(opcoes As PrePrintDTO)
        Dim SH = SessionHelper.GetFromSession()
        ' When the session has no Matriculas dictionary, an empty list is used; otherwise its keys
        ' become the selected enrolment ids.
        Dim ids = If(SH.Report.Matriculas Is Nothing, New List(Of Integer), SH.Report.Matriculas.Keys.ToList)
        Dim dados = New InovarServices.EnsinoBasico.Impressao.EB232.Dados() With {.IDTurma = SH.Report.FK_Turma, .IDsMatriculas = If(opcoes.TodosAlunos, New List(Of Integer), ids), .IncluirSintesesDisciplinas = opcoes.IncluirSintesesDisciplinas, .IncluirSintesesGlobais = opcoes.IncluirSintesesGlobais, .IncluirDominiosEParametros = opcoes.MostraDominio, .ComMorada = opcoes.ComMorada}

        ' The year text and the turma's name, year and cycle are resolved once here and passed to
        ' StartPrint, which stamps them onto every formula.
        Dim anoLetivo = SH.AnoLectivo.Texto
        Dim tService As New InovarServices.EnsinoBasico.TurmaService
        Dim nomeTurma = tService.DaDesignacaoTurma(dados.IDTurma)
        Dim ano = tService.DaNomeAnoTurmaFormatado(dados.IDTurma)

        Dim cicloEnsino = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaNivelEnsinoTurma(dados.IDTurma)

        ' StartPrint is the work delegate and FinishPrint the second delegate given to
        ' ASyncTask.Run.
        Dim pt As New ASyncTask
        pt.Run(Sub()
                   StartPrint(dados, anoLetivo, nomeTurma, ano, cicloEnsino)
               End Sub, Sub()
                            FinishPrint()
                        End Sub)
    End Sub

    Private Sub StartPrint(ByVal dados As InovarServices.EnsinoBasico.Impressao.EB232.Dados, ByVal anoLetivo As String, ByVal nomeTurma As String, ByVal ano As String, ByVal cicloEnsino As String)
        Dim formulas = New InovarServices.EnsinoBasico.Impressao.EB232().Listar(dados)
        ' A Nothing or empty result adds a warning and returns without adding any page or RGPD
        ' log.
        If formulas Is Nothing OrElse Not formulas.Any Then
            AddWarning("Não existem registos para imprimir.")
            Return
        End If

        For Each formula In formulas
            formula.AnoLetivo = anoLetivo
            formula.Turma = nomeTurma
            formula.Ano = ano
            formula.CicloEnsino = cicloEnsino
        Next

        ' One page is generated per formula, in the order Listar returns them. A guardian id is
        ' collected only when addresses are included and the id is not 0.
        For Each formula In formulas
            GeraRelatorioAluno(formula, dados.IncluirSintesesDisciplinas, dados.IncluirSintesesGlobais, dados.IncluirDominiosEParametros, dados.ComMorada)

            If dados.ComMorada Then
                If Not formula.PK_EncEdc = 0 Then
                    _idsEncEdu.Add(formula.PK_EncEdc)
                End If
            End If
        Next

        ' Logs address access only when addresses were printed, using distinct guardian ids. For
        ' example, ids 12, 12 and 7 are logged once each as 12 and 7, with the single field
        ' "Morada".
        If dados.ComMorada Then
            '[RGPD]
            RGPD_SaveLog(InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(_idsEncEdu.Distinct.ToList), New List(Of String) From {"Morada"})
        End If
    End Sub

    ''' <summary>
    ''' Maps one Formula onto the header and rows of the Relatorios.Alunos.EB232 report and adds it
    ''' as a page. The option flags reach the report only as the Mostra fields, while the per-period
    ''' values for all four periods are always copied.
    ''' </summary>
    Private Sub GeraRelatorioAluno(f As InovarServices.EnsinoBasico.Impressao.EB232.Formula, mostrarSintesesPorDisciplina As Boolean, mostrarSintesesGlobais As Boolean, mostraDominiosEParametros As Boolean, comMorada As Boolean)
        Dim cabecalho As New Relatorios.Alunos.EB232.Cabecalho() With {
            .IDRelatorio = "EB232",
            .NomeAluno = f.NomeAluno,
            .NProcesso = f.NProcesso,
            .NomeEncEducacao = f.NomeEncEducacao,
            .MoradaEE = f.MoradaEE,
            .CodigoPostalEE = f.CodigoPostalEE,
            .LocalidadeEE = f.LocalidadeEE,
            .CicloEnsino = f.CicloEnsino,
            .AnoLetivo = f.AnoLetivo,
            .Turma = f.Turma,
            .Ano = f.Ano,
            .ResultadoFinal = f.ResultadoFinal,
            .EhSemestral = f.EhSemestral,
            .NumMomentos = f.NumMomentos,
            .SinteseGlobal1P = f.SinteseGlobal1P,
            .SinteseGlobal2P = f.SinteseGlobal2P,
            .SinteseGlobal3P = f.SinteseGlobal3P,
            .SinteseGlobal4P = f.SinteseGlobal4P,
            .Alineas = f.Alineas,
            .MostraMorada = comMorada,
            .MostraSintesesPorDisciplina = mostrarSintesesPorDisciplina,
            .MostraSintesesGlobais = mostrarSintesesGlobais,
            .MostraDominiosEParametros = mostraDominiosEParametros
        }

        ' Each Formula line becomes one report row, in the same order and copied field for field.
        Dim linhas As List(Of Relatorios.Alunos.EB232.Linha) = (From l In f.Linhas
                                                                Select New Relatorios.Alunos.EB232.Linha() With {
                                                                    .Disciplina = l.Disciplina,
                                                                    .FaltasJ = l.FaltasJ,
                                                                    .FaltasI = l.FaltasI,
                                                                    .Nota1P = l.Nota1P,
                                                                    .Nota2P = l.Nota2P,
                                                                    .Nota3P = l.Nota3P,
                                                                    .Nota4P = l.Nota4P,
                                                                    .Sintese1P = l.Sintese1P,
                                                                    .Sintese2P = l.Sintese2P,
                                                                    .Sintese3P = l.Sintese3P,
                                                                    .Sintese4P = l.Sintese4P,
                                                                    .Dominio = l.Dominio,
                                                                    .ClassDominio1P = l.ClassDominio1P,
                                                                    .ClassDominio2P = l.ClassDominio2P,
                                                                    .ClassDominio3P = l.ClassDominio3P,
                                                                    .ClassDominio4P = l.ClassDominio4P,
                                                                    .Parametro = l.Parametro,
                                                                    .Classificacao1P = l.Classificacao1P,
                                                                    .Classificacao2P = l.Classificacao2P,
                                                                    .Classificacao3P = l.Classificacao3P,
                                                                    .Classificacao4P = l.Classificacao4P
                                                                    }).ToList

        Dim report As Relatorios.Alunos.EB232 = New Relatorios.Alunos.EB232(cabecalho, linhas)

        ' Each call adds one PDF page, and pages build up across the loop in StartPrint until
        ' FinishPrint publishes them.
        AddPage(report, DownloadContentType.Pdf, False)
    End Sub

    Private Sub FinishPrint()
        ' The bytes returned by PublishWithFileName are kept in _pdf, which the PDF property
        ' exposes.
        _pdf = PublishWithFileName(_send, DownloadContentType.Pdf, ".pdf", NomeReduzidoRelatorio, False)
    End Sub
End Class
