' Builds a per-class report of the support measures decided for each student and publishes it as
' PDF, DOC or Excel. A click runs Print(), which checks the session's class selection and opens
' the PrePrint dialog; the dialog calls back Print(conf), which packs the year and the classes
' into a MyData. An ASyncTask then runs PrintMassiveData, which calls GenerateRpt once per class,
' and SendReport publishes the pages. _send, _tipo and _pdf are shared across these steps: _tipo
' must be set before any page is added or the report is published.
Imports InovarServices
Imports InovarServices.GLOBAL_
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions.Collections

Public Class EB209d
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _tipo As DownloadContentType
    Private _isProfissional As Boolean
    Private _mostraPrePrintTurmas As Boolean

    Public Sub New(isProfissional As Boolean, Optional ComPrePrintTurmas As Boolean = False)
        ' ButtonText is reused as the report's short name and as the identifier passed to each
        ' page, so changing it changes both.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB209d")
        ButtonToolTip = "Medidas de suporte à aprendizagem e à inclusão"
        _isProfissional = isProfissional
        _mostraPrePrintTurmas = ComPrePrintTurmas
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d = New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every data item starts as not needed. The class selection is needed only when the
            ' dialog will not let the user pick classes, so with ComPrePrintTurmas True the
            ' dictionary is all False.
            For Each k As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(k) = False
            Next
            d(ReportDataNeeded.Turma) = Not _mostraPrePrintTurmas
            d(ReportDataNeeded.Turmas) = Not _mostraPrePrintTurmas
            Return d
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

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

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Stored for SendReport, which reads it only once the async work ends. A direct button
        ' click skips this overload, so the field's default True applies.
        _send = send
        Print()
    End Sub

    Public Sub Print()
        Dim s As SessionHelper = SessionHelper.GetFromSession
        ' Without a dialog class list the session must hold a single class (FK_Turma not 0) or a
        ' list of classes. If both are missing the user is warned and no dialog opens.
        If Not _mostraPrePrintTurmas AndAlso s.Report.FK_Turma = 0 AndAlso s.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        If _mostraPrePrintTurmas Then
            PrePrint.Open(AddressOf Print, PrePrint.Opcao.EscolheTurmas, PrePrint.Opcao.PDF_DOC_Excel)
        Else
            PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC_Excel)
        End If
    End Sub
    Private Sub Print(conf As PrePrintDTO)
        Dim s As SessionHelper = SessionHelper.GetFromSession
        Dim a As ApplicationHelper = ApplicationHelper.GetFromApplication
        ' Kept in a field because GenerateRpt and SendReport read the chosen format later and
        ' receive no parameter for it.
        _tipo = conf.Formato

        Dim m As New MyData() With {
                    .AnoLetivo = s.AnoLectivo.Inteiro,
                    .AnoLetivoTexto = s.AnoLectivo.Texto,
                    .IDRelatorio = ButtonText,
                    .NumPautaProcesso = a.Config.NumPautaTurmaProcesso
                }

        ' Classes chosen in the dialog take precedence. Otherwise the session's single class is
        ' printed, with its name looked up by that modality's service, or without one the
        ' session's list of classes.
        If conf.TurmasEscolhidas.Any Then
            m.Turmas = (From x In conf.TurmasEscolhidas Select New MyData.Turma With {.Modalidade = x.ModalidadeEnsino_, .Id = x.PK_Turma, .Nome = x.NomeTurmaComNomeAnoEscolar}).ToList
        ElseIf s.Report.FK_Turma = 0 Then
            ' The session list holds only ids (Key) and names (Value), so the modality comes from
            ' the constructor flag.
            m.Turmas = (From x In s.Report.Turmas Select New MyData.Turma With {.Modalidade = If(_isProfissional, ModalidadeDeEnsino.Profissional, ModalidadeDeEnsino.EnsinoBasico), .Id = x.Key, .Nome = x.Value}).ToList
        Else
            If _isProfissional Then
                Dim n As String = (New InovarProfissionalDAL.DAL.TurmaService).DaNomeDaTurma(s.Report.FK_Turma, a.Config_profissional.AnoCurricular123)
                m.Turmas = New List(Of EB209d.MyData.Turma) From {
                    New MyData.Turma With {.Modalidade = ModalidadeDeEnsino.Profissional, .Id = s.Report.FK_Turma, .Nome = n}
                }
            Else
                Dim n As String = (New InovarServices.EnsinoBasico.TurmaService).DaNomeTurmaComAno(s.Report.FK_Turma, " ", "")
                m.Turmas = New List(Of EB209d.MyData.Turma) From {
                    New MyData.Turma With {.Modalidade = ModalidadeDeEnsino.EnsinoBasico, .Id = s.Report.FK_Turma, .Nome = n}
                }
            End If
        End If


        ' Only the MyData snapshot is handed to the task, so the page loop reads no session or
        ' application state.
        Dim t = New ASyncTask(300, "", Nothing)
        t.Run(AddressOf PrintMassiveData, m, AddressOf SendReport)
    End Sub

    Private Sub PrintMassiveData(param As Object)
        Dim d As MyData = param
        ' Classes are processed in list order, and each class with data adds its own page.
        For Each t In d.Turmas
            GenerateRpt(d.AnoLetivo, d.AnoLetivoTexto, t.Id, t.Nome, t.Modalidade, d.NumPautaProcesso, d.IDRelatorio)
        Next
    End Sub

    Private Sub SendReport()
        _pdf = PublishWithFileName(_send, _tipo, "", NomeReduzidoRelatorio, False)
    End Sub

    Private Sub GenerateRpt(anoLetivo As Integer, anoLetivoTexto As String, idTurma As Integer, nomeTurma As String, modalidade As ModalidadeDeEnsino, numPautaProcesso As Boolean, idRelatorio As String)
        Dim appItem As InovarMais.Core.Shared.AppItem = UtilService.GetAppItemFromModalidade(modalidade)
        Dim f As Relatorios.Alunos.Subreport_DL542018.Formula = GetDados(anoLetivo, idTurma, appItem, numPautaProcesso)
        ' Count is used as a Boolean, so a class is skipped when GetDados returns Nothing or
        ' returns no rows.
        If f IsNot Nothing AndAlso f.Dados.Count Then
            Using report = New Relatorios.Alunos.EB209d(f, anoLetivoTexto, nomeTurma, idRelatorio)
                AddPage(report, _tipo, False)
            End Using
        End If
    End Sub

    Friend Shared Function GetDados(anoLetivo As Integer, idTurma As Integer, aplicacao As InovarMais.Core.Shared.AppItem, numPautaProcesso As Boolean) As Relatorios.Alunos.Subreport_DL542018.Formula
        Dim test = DL54.DL54_Service_PorAplicacao.GetAlunosTurma(aplicacao, idTurma)
        ' A class without students yields Nothing rather than an empty Formula.
        If test.Count = 0 Then Return Nothing
        ' Measures are fetched once for the distinct student ids. The lookup then groups them per
        ' student.
        Dim medidas = DL54.DL54_Service.GetMedidasAlunosDecididas(anoLetivo, test.Distinct(Function(x) x.IdAluno).ToList)
        Dim d = medidas.ToLookup(Function(x) x.IdAluno)
        ' A lookup with no groups means nobody in the class has a decided measure, so this also
        ' returns Nothing.
        If d.Count = 0 Then Return Nothing
        Dim f = New Relatorios.Alunos.Subreport_DL542018.Formula
        f.Dados = New List(Of Relatorios.Alunos.Subreport_DL542018.Dados)
        For Each m In test
            Dim tempMedidas = d(m.IdAluno).ToList
            ' Students without measures get no row, so a class keeps only the students who have at
            ' least one measure.
            If tempMedidas.Count <> 0 Then
                Dim dados As New Relatorios.Alunos.Subreport_DL542018.Dados With {
                    .Nome = m.Nome,
                    .Numero = If(numPautaProcesso, m.Processo, m.NumeroOrdem)
                }
                ' Measures are sorted by category id, then by order. For example, (category 2,
                ' order 1) and (category 1, order 3) print the category 1 measure first, as
                ' "Categoria: Descricao".
                dados.Medidas = (From x In tempMedidas Order By x.IdCategoria, x.Ordem Select x.Categoria & ": " & x.Descricao).ToList
                f.Dados.Add(dados)
            End If
        Next

        Return f
    End Function

    ''' <summary>
    ''' The parameter object handed through ASyncTask, which takes a single Object and is cast back
    ''' in PrintMassiveData.
    ''' </summary>
    Private Class MyData
        Property Turmas As List(Of Turma)
        Property AnoLetivo As Integer
        Property AnoLetivoTexto As String
        Property IDRelatorio As String
        Property NumPautaProcesso As Boolean

        Class Turma
            Property Id As Integer
            Property Nome As String
            Property Modalidade As ModalidadeDeEnsino
        End Class
    End Class

End Class
