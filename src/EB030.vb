' Produces a class list report with one column per subject, for one class or for a batch of
' classes held in the session. A click runs Print(), which checks that a class is selected and
' opens PrePrint. PrePrint calls back Print(PrePrintDTO), which stores the output format in
' fields. It then runs GenerateReport once per class, either in an ASyncTask or inline.
' DoFinalWork then publishes the accumulated pages and keeps the bytes in _pdf. GetDados and
' GetColumnNames are Shared, so the row data and column headers can be built without a button
' instance.
Imports Relatorios.Alunos.EB030
Imports Telerik.Reporting
Imports InovarMais.Core
Imports InovarMais.Core.Dictionary
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico.TurmaService
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_


Public Class EB030
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' In design mode nothing is set up, so the designer never runs the naming helper or wires the
    ''' click to Print.
    ''' </summary>
    Public Sub New()
        If Not IsInDesignMode Then
            Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB030")
            Me.ButtonToolTip = "Relação de turma (com disciplinas)"
            Me.SetActionToPrintClick(AddressOf Print)
        End If
    End Sub

#Region "IAmReportButton"

    ''' <summary>
    ''' The long name is the tooltip text set in the constructor.
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, Me.ButtonText)
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private _send As Boolean = True
    Private _pdf() As Byte
    ''' <summary>
    ''' DoFinalWork reads the send flag later, after PrePrint calls back, so it is kept in _send
    ''' rather than passed along.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Starts from every NivelEnsino value and drops only Pre.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Dim ret As New List(Of NivelEnsino)
            For Each foo As NivelEnsino In [Enum].GetValues(GetType(NivelEnsino))
                ret.Add(foo)
            Next
            'E necessario descategorizar. Apanha mais do que e preciso
            ret.Remove(NivelEnsino.Pre)
            Return ret.ToArray
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value starts as False, and only Turma and Turmas are then flagged as
    ''' needed.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each foo As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(foo) = False
            Next
            ret(ReportDataNeeded.Turma) = True
            ret(ReportDataNeeded.Turmas) = True
            Return ret
        End Get
    End Property

#End Region

    ''' <summary>
    ''' When more than one class is selected, the batch selection is set to Nothing. A selection of
    ''' zero or one class is left as it is.
    ''' </summary>
    Public Shared Sub SetIfIsNotFromReports()
        Dim mySession As SessionHelper = SessionHelper.GetFromSession

        'Seleccao de turma em massa
        If mySession.Report.Turmas.Count > 1 Then
            mySession.Report.Turmas = Nothing
        End If

        ' Writing the helper back stores the change in the session for later reads.
        mySession.SetToSession()
    End Sub

    ''' <summary>
    ''' Warns and stops only when no single class is chosen (FK_Turma is 0) and the batch list is
    ''' empty. Otherwise PrePrint shows the listed options and calls Print(PrePrintDTO) with the
    ''' user's choices.
    ''' </summary>
    Private Sub Print()
        Dim mySession As SessionHelper = SessionHelper.GetFromSession

        If mySession.Report.FK_Turma = 0 AndAlso mySession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        PrePrint.Open(AddressOf Print, PrePrint.Opcao.DiaCalculoIdade, PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.Ase, PrePrint.Opcao.TodasDisciplinas)
    End Sub

    Private _tipo As DownloadContentType
    Private _extensao As String
    ''' <summary>
    ''' Format and extension go into fields because GenerateReport and DoFinalWork read them instead
    ''' of taking parameters. A non-empty Turmas takes precedence over FK_Turma: with Turmas keys 5
    ''' and 9 and FK_Turma 3, pages are produced for 5 and 9 only.
    ''' </summary>
    Private Sub Print(data As PrePrintDTO)
        _tipo = data.Formato
        _extensao = data.Extensao
        Dim mySession As SessionHelper = SessionHelper.GetFromSession
        Dim myObject = New MyData(mySession.Report.Turmas, mySession.Report.FK_Turma, data.DiaCalculoIdade, data.Ase, data.TodasDisciplinasDaTurma)

        'Seleccao de turma em massa
        If mySession.Report.Turmas.Count > 0 Then
            ' DoFinalWork is the completion action, so publishing happens after the loop has added
            ' every class's page.
            Dim ayncTask = New ASyncTask(300, "", Nothing)
            ayncTask.Run(AddressOf PrintMassiveData, myObject, New Action(AddressOf DoFinalWork))
        Else 'Seleccao de turma individual
            ' For a single class, the page is built and published synchronously in this call.
            GenerateReport(myObject)
            DoFinalWork()
        End If
    End Sub

    ''' <summary>
    ''' One MyData object is reused, with PK_Turma overwritten for each dictionary key. Every page
    ''' therefore shares the same options and is added in the dictionary's enumeration order.
    ''' </summary>
    Private Sub PrintMassiveData(param As Object)
        Dim obj = CType(param, MyData)
        For Each foo In obj.Turmas
            obj.PK_Turma = foo.Key
            GenerateReport(obj)
        Next
    End Sub

    Private Sub DoFinalWork()
        ' Publishes every page added so far in the chosen format, using the short report name, and
        ' keeps the result for the PDF property.
        _pdf = PublishWithFileName(_send, _tipo, _extensao, NomeReduzidoRelatorio, False)
    End Sub

    Private Sub GenerateReport(obj As MyData)
        Dim serviceImpressao As New InovarServices.EnsinoBasico.Impressao.EB030
        Dim serviceEscola As New EscolaService
        Dim serviceTurma As New InovarServices.EnsinoBasico.TurmaService
        Dim serviceTurmaNL As New TurmaServiceNovoLayout
        Dim serviceCurriculo As New CurriculosService

        ' The course name passed in is element 1 of this class's entry in the
        ' DaIDNomeCursoPelasTurmas result.
        Dim dados = GetDados(obj.PK_Turma, obj.TodasAsDisciplinas, obj.MySession.AnoLectivo.Inteiro,
                             obj.MySession.AnoLectivo.Texto, obj.MyApp.Config.NumPautaTurmaProcesso,
                             obj.MyApp.Config.OrdenarPautaAlfabeticamente, obj.Dia, obj.Ase, NomeReduzidoRelatorio,
                               serviceCurriculo.DaIDNivelEnsinoPelaTurma(obj.PK_Turma),
                              serviceCurriculo.DaIDNomeCursoPelasTurmas(New List(Of Integer) From {obj.PK_Turma})(obj.PK_Turma)(1))


        ' The header data goes to the report constructor, and the Formula rows are added as its
        ' source.
        Dim report = New Relatorios.Alunos.EB030(dados.Construtor)
        report.AddSource(dados.DadosReport)

        ' Headers come from the same subject list GetDados used for the rows, so Disc1..DiscN line
        ' up with the data columns.
        report.SetCabecalhoDaTabela(GetColumnNames(dados.Disciplinas, obj.Ase))

        ' The page is appended to the set that DoFinalWork later publishes.
        AddPage(report, _tipo)
    End Sub

    ''' <summary>
    ''' Gathers everything one class needs, namely the header data, the typed rows and the subject
    ''' list, and bundles them into Dados so the caller can build the report and its column headers
    ''' from one consistent list.
    ''' </summary>
    Public Shared Function GetDados(PkTurma As Integer, TodasAsDisciplinas As Boolean, AnoLetivoInteiro As Integer, TextoAnoLetivo As String, NumPautaTurmaProcesso As Boolean,
                                    OrdenarPautaAlfabeticamente As Boolean, Dia As Integer, Ase As Boolean, NomeReduzido As String, PkCicloEnsino As Integer, nomeCurso As String) As Dados
        Dim serviceImpressao As New InovarServices.EnsinoBasico.Impressao.EB030
        Dim serviceEscola As New EscolaService
        Dim serviceTurma As New InovarServices.EnsinoBasico.TurmaService
        Dim serviceTurmaNL As New TurmaServiceNovoLayout
        Dim serviceCurriculo As New CurriculosService

        ' Passing Not TodasAsDisciplinas means the second argument is True whenever the user did
        ' not ask for all subjects.
        Dim disciplinas = serviceTurmaNL.DaListaDeDisciplinasNaTurma(PkTurma, Not TodasAsDisciplinas, True)
        Dim data = serviceImpressao.Listar(PkTurma, disciplinas, AnoLetivoInteiro, NumPautaTurmaProcesso,
                                           OrdenarPautaAlfabeticamente, Dia, Ase, True, True)
        Dim cursosDTO = serviceCurriculo.DaIDNomeCursoPelasTurmas(New List(Of Integer) From {PkTurma})

        Dim designationWorstCase = serviceTurma.DaNomeAnoPelaTurma(PkTurma)
        ' CicloEnsino avoids repeating the year. If nomeCurso already contains the
        ' DaNomeAnoPelaTurma text it is used unchanged; otherwise "Curso X" and "7.º ano" become
        ' "Curso X - 7.º ano". EscondeRepetente is True only when PkCicloEnsino equals 1.
        Dim construtorDados = New Construtor With {
            .IDRelatorio = NomeReduzido,
            .Escola = serviceEscola.DaNomeEscolaPelaTurma(PkTurma),
            .DT = serviceTurmaNL.DaNomeDT(PkTurma),
            .AnoLetivo = TextoAnoLetivo,
            .Ano = serviceTurma.DaNomeAnoTurma(PkTurma),
            .Turma = serviceTurma.DaDesignacaoTurma(PkTurma),
            .CicloEnsino = If(nomeCurso.Contains(designationWorstCase), nomeCurso, $"{nomeCurso} - {designationWorstCase}"),
            .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(serviceTurma.GetFKAnoDaTurma(PkTurma)),
            .EscondeRepetente = (PkCicloEnsino = 1)
        }

        ' Converts the listing into Formula objects for the report's data source.
        Dim formulas As List(Of Formula) = data.ToTypedList(Of Formula)

        Return New Dados With {
            .Construtor = construtorDados,
            .DadosReport = formulas,
            .Disciplinas = disciplinas
        }
    End Function

    ''' <summary>
    ''' Maps subjects to slots Disc1..DiscN in list order, then puts "ASE" or an empty string into
    ''' Disc(N+1). SetValuesOfDictionaryTo copies the dictionary onto a NomeDisciplina. Example:
    ''' three subjects with ase True fill Disc1..Disc3, and Disc4 becomes "ASE".
    ''' </summary>
    Public Shared Function GetColumnNames(data As List(Of InovarServices.DALDTOs.DTODisciplina), ase As Boolean) As NomeDisciplina
        Dim dicionario = New Dictionary(Of String, Object)
        For i As Integer = 1 To data.Count
            Dim disciplina = data(i - 1)
            Dim grupoOpcao As String = InovarServices.EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(disciplina.Fk_GrupoOpcaoDisciplinar, True)
            Dim nomeReduzido = disciplina.NomeReduzido

            ' For subjects in an option group, one trailing dot is removed before the group suffix
            ' is appended, so "Ing." becomes "Ing" plus the suffix. The empty check comes first
            ' because Last throws on an empty string.
            If disciplina.Fk_GrupoOpcaoDisciplinar > 0 Then
                If nomeReduzido <> "" AndAlso nomeReduzido.Last.ToString = "." Then
                    nomeReduzido = Mid(nomeReduzido, 1, nomeReduzido.Length - 1)
                End If
                nomeReduzido += grupoOpcao
            End If

            dicionario("Disc{0}".FormatWith(i)) = nomeReduzido
        Next
        dicionario("Disc{0}".FormatWith(data.Count + 1)) = If(ase, "ASE", "")
        Dim service = New InovarServices.GLOBAL_.UtilService
        Dim ret = New NomeDisciplina
        service.SetValuesOfDictionaryTo(dicionario, ret)

        Return ret
    End Function

    ''' <summary>
    ''' Bundles the PrePrint choices and the class selection into the single object ASyncTask passes
    ''' along. PK_Turma is a writable field so the batch loop can retarget it, and MySession and
    ''' MyApp come from DTOReport.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport
        Public ReadOnly Turmas As Dictionary(Of Integer, String)
        Public PK_Turma As Integer
        Public Property Dia As Integer
        Public Property Ase As Boolean
        Public Property TodasAsDisciplinas As Boolean

        Public Sub New(_turmas As Dictionary(Of Integer, String), pkTurma As Integer, _dia As Integer, _ase As Boolean, _todasAsDisciplinas As Boolean)
            Turmas = _turmas
            PK_Turma = pkTurma
            Dia = _dia
            Ase = _ase
            TodasAsDisciplinas = _todasAsDisciplinas
        End Sub
    End Class

    ''' <summary>
    ''' Result of GetDados: the report constructor data, the Formula rows and the subject list used
    ''' for the column headers.
    ''' </summary>
    Public Class Dados
        Public Property Construtor As Construtor
        Public Property DadosReport As List(Of Formula)
        Public Property Disciplinas As List(Of InovarServices.DALDTOs.DTODisciplina)
    End Class
End Class
