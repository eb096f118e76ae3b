' Builds the EB234 report button, which checks that a class is selected, opens the pre-print
' dialog, then adds one page per chosen enrolment and publishes them together. Control flows Print
' → PrePrint.Open → Imprime → ImprimeMapa for each enrolment → PublishWithFileName, whose result
' is kept in PDF. The intercalar flag is fixed at construction. It picks the tooltip and long
' name, is passed to the report builder, and requires an intermediate date for the chosen period.
Imports Relatorios.Alunos
Imports i9.Services.Reports
Imports InovarDal
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports MembershipRolesProfiles.RGPD
Imports InovarServices
Imports InovarServices.EnsinoBasico

Public Class EB234
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Set through its _PDF backing field at the end of Imprime; it stays Nothing until a print
    ''' completes.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF

    Private _send As Boolean = True
    ''' <summary>
    ''' Assigned only in the constructor, so one instance always prints the same variant.
    ''' </summary>
    Private _intercalar As Boolean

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

    ''' <summary>
    ''' The flag must be stored before Print runs, because Imprime reads it later when publishing.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub


    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.CicloEnsino1, NivelEnsino.CicloEnsino2}
        End Get
    End Property


    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result = New Dictionary(Of ReportDataNeeded, Boolean)()
            ' Every enum value starts as False, so any value not set below is reported as not
            ' needed.
            For Each o In [Enum].GetValues(GetType(ReportDataNeeded))
                Dim needed As ReportDataNeeded = CType(o, ReportDataNeeded)
                result((needed)) = False
            Next

            result(ReportDataNeeded.Turma) = True
            result(ReportDataNeeded.Aluno) = True
            result(ReportDataNeeded.AnoLectivo) = True
            result(ReportDataNeeded.TodasSituacoes) = True

            Return result
        End Get
    End Property

    Public Sub New()
        ' The parameterless form builds the periodic variant.
        Me.New(False)
    End Sub

    Public Sub New(intercalar As Boolean)
        _intercalar = intercalar
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB234")
        ButtonToolTip = If(intercalar,
            "Ficha de Informação Intermédia (Colégio de DorreLia)",
               "Ficha de Informação Periódica (Colégio de DorreLia)")
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        Dim MySession = SessionHelper.GetFromSession()
        If MySession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        Dim options = New PrePrint.Opcao() {PrePrint.Opcao.Periodo, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.ImpressaoContinua}
        'não se pretende imprimir em virtual data room sem fazer a certificação do documento
        PrePrint.Open(AddressOf Imprime, options)
    End Sub

    Private Sub Imprime(options As PrePrintDTO)

        Dim MySession = SessionHelper.GetFromSession()

        'Correção de erro relatório intercalar
        If _intercalar AndAlso Not AnoLectivoService.HasDataIntercalar(options.Periodo, MySession.Report.FK_Turma) Then
            MyMsg.W(String.Format("Não é possível imprimir este relatório porque a data intercalar do {0} não está definida.", EnsinoBasico.Resources.Lang.Periodo.ToLower()))
            Exit Sub
        End If

        If options.TodosAlunos Then

            'Trata todos os alunos
            Dim listaIdsAlunos = (New TurmaServiceNovoLayout).DaListaAlunosTurma(MySession.Report.FK_Turma, False)
            ' Pages follow the students' names in alphabetical order.
            Dim alunosOrdenadosPorNome = listaIdsAlunos.OrderBy(Function(x) x.NomeAluno)
            For Each alunoDaTurma In alunosOrdenadosPorNome
                ImprimeMapa(alunoDaTurma.FK_Matricula, MySession.Report.FK_Turma, options.Formato, options.Periodo, options.ImpressaoContinua)
            Next

        Else
            ' Both ids must be non-zero; for example, FK_Aluno = 5 with FK_Matricula = 0 still
            ' gives the warning.
            If {MySession.Report.FK_Aluno, MySession.Report.FK_Matricula}.Contains(0) Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                Exit Sub
            End If

            ' With two or more entries, each key is passed as the enrolment id; with one or none,
            ' the selected FK_Matricula is used instead.
            If MySession.Report.Matriculas.Count > 1 Then
                For Each kvp In MySession.Report.Matriculas
                    ImprimeMapa(kvp.Key, MySession.Report.FK_Turma, options.Formato, options.Periodo, options.ImpressaoContinua)
                Next
            Else
                ImprimeMapa(MySession.Report.FK_Matricula, MySession.Report.FK_Turma, options.Formato, options.Periodo, options.ImpressaoContinua)
            End If
        End If
        ' Publishes every page added by ImprimeMapa as one document.
        _PDF = PublishWithFileName(_send, options, NomeReduzidoRelatorio)
    End Sub

    Private Sub ImprimeMapa(pkMatricula As Integer, pkTurma As Integer, tipo As DownloadContentType, periodo As Integer, impressaoContinua As Boolean)
        Dim mySession = SessionHelper.GetFromSession()

        ' The enrolment is loaded only to get its student id for the extra-activities lookup.
        Dim mat As New DALENSINOBASICO.Matricula(pkMatricula)

        Dim nomePeriodo = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(pkTurma, periodo)
        Dim relatorio As Relatorios.Alunos.EB234 = New InovarServices.EnsinoBasico.Impressao.EB234().CriaRelatorio(pkMatricula, pkTurma, periodo, _intercalar, NomeReduzidoRelatorio, mySession.AnoLectivo.Inteiro, mySession.AnoLectivo.Texto, nomePeriodo, impressaoContinua, True)

        'Atividades Extra
        Dim lista = i9.Services.AtividadesExtra.Services.ConsultaService.GetAtividadesParaRelatorioPeriodo(mat.Fk_Aluno, mySession.AnoLectivo.Inteiro, periodo, nomePeriodo)
        ' The extra-activities source is attached only when at least one activity exists for the
        ' period.
        If lista.Any Then
            relatorio.AddSourceToAtividades(lista)
        End If
        AddPage(relatorio, tipo, False)
    End Sub
End Class
