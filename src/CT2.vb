' Builds the class characterisation report for the class stored in the session report. A print
' click opens the pre-print dialog, and the chosen format comes back to RecebeConfig. RecebeConfig
' first lays out the page through ImprimeMapa, then publishes it and keeps the bytes for the PDF
' property. ImprimeMapa collects class data and a map from process number to name for enrolled
' students, which PreencheDadosNecessarios assembles from several enrolment and student lookups.
' Print(send) must set _send before the dialog answers, because RecebeConfig reads it when
' publishing.
Imports GUICaracterizacao
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports GUICaracterizacao.MostrarCaraterizacaoTurma
Imports InovarServices.GLOBAL_
Imports InovarServices.ServiceInterfaces
Imports InovarDal.DataStructRegular
Imports InovarMais.Core.Shared

Public Class CT2
    Inherits ButtonTelerik
    Implements IAmReportButton
    ''' <summary>
    ''' Passed to Publish in RecebeConfig. It starts True and keeps whatever value the last
    ''' Print(send) call set.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by the last Publish and stays Nothing until a report has been
    ''' produced.
    ''' </summary>
    Private _pdf() As Byte
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            PDF = _pdf
        End Get
    End Property
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            NomeExtensoRelatorio = Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            NomeReduzidoRelatorio = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "CT2")
        ButtonToolTip = "Caracterização da turma"
        MyBase.SetActionToPrintClick(AddressOf Print)
    End Sub
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' A new map is built on every read. Every ReportDataNeeded value starts False and only
            ' Turma is switched on, so the caller supplies just the selected class.
            Dim lista As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each r In [Enum].GetValues(GetType(ReportDataNeeded))
                lista(r) = False
            Next
            lista(ReportDataNeeded.Turma) = True
            Return lista
        End Get
    End Property
    Private Sub Print()
        ' Opens the pre-print dialog with the PDF_DOC option, and RecebeConfig runs with the
        ' user's choice.
        PrePrint.Open(AddressOf RecebeConfig, PrePrint.Opcao.PDF_DOC)
    End Sub
    Private Sub RecebeConfig(data As PrePrintDTO)
        Dim currSession = SessionHelper.GetFromSession()
        ' Word layout is requested only when the chosen format is Word. The page has to be added
        ' here, before Publish, to be part of the output.
        ImprimeMapa(data.Formato = DownloadContentType.Word)
        _pdf = Publish(_send, data.Formato, data.Extensao, "", False)
    End Sub

    Private Sub ImprimeMapa(ByVal toWord As Boolean)
        Dim report = SessionHelper.GetFromSession().Report
        Dim nomeTurma As String = report.Nome_Turma
        Dim idTurma As Integer = report.FK_Turma
        ' The class's characterisation settings supply the questionnaire placed in the helper
        ' below.
        Dim configTurma As ConfigTurmaCaracterizacao = New DadosExtraTurmaService().Get(Of ConfigTurmaCaracterizacao)(idTurma)
        Dim serviceTurma As New InovarServices.EnsinoBasico.TurmaService
        Dim turmaHelper = New GUICaracterizacao.TurmaHelper() With {
            .Ano = serviceTurma.DaNomeAnoTurma(idTurma),
            .Turma = nomeTurma,
            .IDTurma = idTurma,
            .QuestionarioCaracterizacao = configTurma.GetQuestionario(),
            .EscolaDaTurma = serviceTurma.DataEscolaDaTurma(idTurma)
        }
        ' Whether the class is POPH-financed decides which title text GetInfoCaracterizacao
        ' returns.
        Dim turmaFinanciadaPoph = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(idTurma)
        Dim titulo = Utils.GetInfoCaracterizacao(turmaFinanciadaPoph, False)
        ' Keyed by process number, so two rows that share one number keep only the later name.
        Dim datas As New Dictionary(Of Integer, String)
        Dim helper As List(Of DadosDosAlunos) = PreencheDadosNecessarios(idTurma)
        Dim sitMatriculado As Integer() = New InovarServices.GLOBAL_.UtilService().GetSituacoesMatriculado()
        For Each i As DadosDosAlunos In helper
            ' Only enrolments whose situation id is among the matriculated situations are listed;
            ' all others are skipped.
            If sitMatriculado.Contains(i.ID_SituacaoMatricula) = False Then Continue For
            datas(i.Num_Processo) = i.Nome_Aluno
        Next

        ' With no enrolled students, a warning is added and no page is produced.
        If datas.Count = 0 Then
            AddWarning("Não existem dados a imprimir")
            Exit Sub
        End If

        Dim ct2 = GetCT2(datas, turmaHelper, titulo, toWord)
        AddPage(ct2)
    End Sub

    ''' <summary>
    ''' One row per enrolment in the class. It joins the enrolment, its situation, and the student's
    ''' process number and name.
    ''' </summary>
    Public Class DadosDosAlunos
        Public Property ID_Aluno As Integer
        Public Property ID_Matricula As Integer
        Public Property ID_SituacaoMatricula As Integer
        Public Property Num_Processo As Integer
        Public Property Nome_Aluno As String
    End Class
    ''' <summary>
    ''' Joins four lookups on the class's enrolments. datas maps enrolment id to student id, names
    ''' and process numbers are fetched by student id, and situations are fetched by enrolment id.
    ''' </summary>
    Private Function PreencheDadosNecessarios(idTurma As Integer) As List(Of DadosDosAlunos)
        Dim helper As New List(Of DadosDosAlunos)
        Dim datas As Dictionary(Of Integer, Integer) = InovarServices.EnsinoBasico.MatriculasNovoLayoutService.DaListaAlunosTurmaDicionario(idTurma)
        Dim nomes As Dictionary(Of Integer, String) = InovarServices.EnsinoBasico.AlunoService.DaNomesPelosIDsAlunos(datas.Values)
        Dim processos As Dictionary(Of Integer, Integer) = InovarServices.EnsinoBasico.AlunoService.ProcessoPelosIDsAlunos(datas.Values)
        Dim situacoesMatriculas = New InovarServices.EnsinoBasico.MatriculasNovoLayoutService().DaListaSituacaoDaMatricula(datas.Keys)

        ' Rows come out ordered by student id: enrolments {10→7, 11→3} yield the row for enrolment
        ' 11 first. Each student id must be a key of both nomes and processos, or the indexer
        ' throws KeyNotFoundException.
        For Each key As KeyValuePair(Of Integer, Integer) In datas.OrderBy(Function(x) x.Value)
            Dim idMatricula = key.Key
            Dim aluno As String = nomes(key.Value)
            Dim processo As Integer = processos(key.Value)
            ' Takes the first situation recorded for this enrolment id.
            Dim situacaoMatricula = situacoesMatriculas.FirstOrDefault(Function(x) x.IdMatricula = idMatricula)
            helper.Add(New DadosDosAlunos With {
                      .ID_Aluno = key.Value,
                      .ID_Matricula = key.Key,
                      .ID_SituacaoMatricula = situacaoMatricula.IdSituacao,
                      .Num_Processo = processo,
                      .Nome_Aluno = aluno
                  })
        Next
        Return helper
    End Function

End Class
