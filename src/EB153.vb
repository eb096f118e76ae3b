' Prints the assessment sheet for one module or UFCD of a selected class and subject. Print()
' checks that both are selected and opens a dialog that asks for the module and its assessment
' date. Print(data) copies the session selection and the dialog result into a private Report
' object and hands it to an ASyncTask. The task's work step, Gera, builds the page through
' GeneratePageReport, and its follow-up, PrintIt, publishes that page into _pdf.
Imports System.Web
Imports Relatorios.Alunos.EB153
Imports Telerik.Reporting
Imports Relatorios.Common
Imports InovarMais.Core.Extensions

Public Class EB153
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Carries the session selection and the dialog result together into the background task, so
    ''' Gera and PrintIt both get everything from one object.
    ''' </summary>
    Private Class Report
        Inherits DTOReport

        Public Property PK_Turma As Integer
        Public Property PK_Disciplina As Integer
        Public Property PK_GrupoOpcaoDisciplinar As Integer

        Public Property PPDTO As New PrePrintDTO
    End Class

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB153")
        ButtonToolTip = "Pauta de avaliação por módulo/UFCD"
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

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {
                InovarServices.EnsinoBasico.NivelEnsino.Cursos_EFA,
                InovarServices.EnsinoBasico.NivelEnsino.Cursos_Vocacionais,
                InovarServices.EnsinoBasico.NivelEnsino.Ensino_Profissional
            }
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each nd In [Enum].GetValues(GetType(ReportDataNeeded))
                res(nd) = False
            Next

            res(ReportDataNeeded.Turma) = True
            res(ReportDataNeeded.Disciplina) = True

            Return res
        End Get
    End Property

    Private Sub Print()
        Dim mysession As SessionHelper = SessionHelper.GetFromSession()

        Dim idTurma As Integer = mysession.Report.FK_Turma

        ' The class is checked before the subject, so with neither selected only the class warning
        ' appears.
        If mysession.Report.FK_Turma = Nothing Then
            _pdf = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        If mysession.Report.FK_Disciplina = Nothing Then
            _pdf = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouADisciplina)
            Exit Sub
        End If

        ' DataAvaliacaoModuloVocacional receives idTurma as its argument; the other two options
        ' take none.
        PrePrint.Open(AddressOf Print, {
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ModuloVocacional, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.DataAvaliacaoModuloVocacional, {idTurma})
        })

    End Sub

    Private Sub Print(data As PrePrintDTO)
        Dim lstreportstream As New List(Of System.IO.Stream)

        Dim mysession = SessionHelper.GetFromSession

        ' The session keys are read when the dialog returns, not inside the task, and travel with
        ' the dialog result in PPDTO.
        Dim reportData As New Report With {
            .PK_Turma = mysession.Report.FK_Turma,
            .PK_Disciplina = mysession.Report.FK_Disciplina,
            .PK_GrupoOpcaoDisciplinar = mysession.Report.FK_GrupoOpcaoDisciplinar,
            .PPDTO = data
        }
        Dim t As New ASyncTask
        ' The same Report instance is passed to both steps; PrintIt takes the format and extension
        ' from its PPDTO.
        t.Run(AddressOf Gera, reportData, AddressOf PrintIt, reportData)
    End Sub

    Private Sub PrintIt(param As Object)
        Dim data As Report = param

        ' Format and extension come from the dialog choice, and the file is named after the short
        ' report name.
        _pdf = PublishWithFileName(_send, data.PPDTO.Formato, data.PPDTO.Extensao, NomeReduzidoRelatorio, False)
    End Sub

    Private Sub Gera(param As Object)
        Dim data As Report = param
        GeneratePageReport(data, data.PPDTO)
    End Sub

    Private Sub GeneratePageReport(reportData As Report, data As PrePrintDTO)

        Dim Modulos As New InovarServices.EnsinoBasico.Impressao.EB153
        Dim cvs As New InovarServices.EnsinoBasico.Vocacional.CursoService
        Dim curriculo As New InovarServices.EnsinoBasico.CurriculosServiceNovoLayout
        Dim ts As New InovarServices.EnsinoBasico.TurmaService

        ' Number of UFCD columns passed to Listar. A basic vocational class keeps 10 and uses
        ' module codes; a secondary vocational class gets 3 and also uses codes; any other class
        ' keeps 10 and uses the module number.
        Dim QtdUFCDTotal As Integer = 10
        Dim usaDescricaoUFCD = False


        ' Indexed by education level, the result says whether the class belongs to that level; the
        ' secondary check below runs only when the vocational check is true.
        Dim isEFA = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(reportData.PK_Turma)

        If isEFA(InovarServices.EnsinoBasico.NivelEnsino.Cursos_Vocacionais) Then
            If isEFA(InovarServices.EnsinoBasico.NivelEnsino.Cursos_Vocacionais_Secundario) Then
                QtdUFCDTotal = 3
            End If
            usaDescricaoUFCD = True
        End If


        Dim disciplina = curriculo.DaDisciplina(reportData.PK_Disciplina)

        Dim modulo = cvs.ListarModulo(data.PK_MatrizModuloVocacional)

        Dim d As New Relatorios.Alunos.EB153.Construtor

        ' quando é um curso do ensino vocacional, não retorna o Número do módulo, retorna null
        ' então é necessário ir buscar o código do módulo.

        Dim numeroOuCodigoModulo = If(usaDescricaoUFCD, modulo.Cod, modulo.Numero.ToString)

        d.Ano = ts.DaNomeAnoTurma(reportData.PK_Turma)
        d.AnoLetivo = reportData.MySession.AnoLectivo.Texto
        d.Turma = ts.DaDesignacaoTurma(reportData.PK_Turma)
        d.NomeDisciplina = disciplina.NomeExtenso
        ' For example, a module numbered 4 is shown as "4 - " followed by its description.
        d.NomeModulo = numeroOuCodigoModulo & " - " & modulo.Descricao
        d.CursoEcoFinanciado = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(reportData.PK_Turma)
        d.CargoDireccao = reportData.MyApp.Escola.TipoOrgaoGestao
        d.DataProfessor = data.DataAvaliacaoModuloVocacional.To_ddmmyyyy_ZeroPadded
        d.IDRelatorio = NomeReduzidoRelatorio
        d.UsaDescricaoUFCD = usaDescricaoUFCD


        ' The page is added while Relatorio153 is still in scope; the pauta source is disposed as
        ' soon as AddSource returns, before AddPage.
        Using Relatorio153 = New Relatorios.Alunos.EB153(d)

            ' School settings decide the student numbering and whether rows are sorted
            ' alphabetically; the assessment date and QtdUFCDTotal come from the steps above.
            Using pautação = Modulos.Listar(reportData.PK_Disciplina, reportData.PK_Turma, reportData.PK_GrupoOpcaoDisciplinar, data.PK_MatrizModuloVocacional, reportData.MyApp.Config.NumPautaTurmaProcesso, reportData.MyApp.Config.OrdenarPautaAlfabeticamente, data.DataAvaliacaoModuloVocacional, QtdUFCDTotal)

                Relatorio153.AddSource(pautação)

            End Using

            Me.AddPage(Relatorio153, data.Formato, False)

        End Using

    End Sub

End Class
