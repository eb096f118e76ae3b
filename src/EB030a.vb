' Produces a variant of the class list with subject columns, built on the same click, PrePrint,
' GenerateReport and DoFinalWork path as EB030. Unlike EB030, its constructor can auto-fill the
' session's class selection. PrePrint offers process number, age and director signature options.
' The subject list is always requested with True as its second argument. Each class's listing is
' disposed once its page is added. The report type is Relatorios.Alunos.EB030a, whose header also
' carries the management body type.
Imports Relatorios.Alunos.EB030
Imports Telerik.Reporting
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.GLOBAL_
Imports InovarServices.EnsinoBasico

Public Class EB030a
    Inherits ButtonTelerik
    Implements IAmReportButton


    ''' <summary>
    ''' Setup also runs in design mode. When fromRelatorios is False, its default, the class
    ''' selection in the session is auto-filled before the click is wired.
    ''' </summary>
    Public Sub New(Optional fromRelatorios As Boolean = False)
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB030a")
        Me.ButtonToolTip = "Relação de turma, sem repetentes (com disciplinas)"

        If Not fromRelatorios Then
            SetIfIsNotFromReports()
        End If

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "IAmReportButton"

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

    ''' <summary>
    ''' Print(Boolean) sets _send, and DoFinalWork reads it after PrePrint calls back.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf() As Byte
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Offers every NivelEnsino value except Pre.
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
    ''' Only Turma and Turmas are flagged True; every other ReportDataNeeded value is False.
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
    ''' Calls TurmasAutoFill on the session's report data and writes the helper back so the filled
    ''' selection persists.
    ''' </summary>
    Private Sub SetIfIsNotFromReports()
        Dim mySession As SessionHelper = SessionHelper.GetFromSession

        mySession.Report.TurmasAutoFill()

        mySession.SetToSession()
    End Sub

    ''' <summary>
    ''' Uses the same selection check as EB030. PrePrint is asked for process, age and director
    ''' signature options instead of the all-subjects choice.
    ''' </summary>
    Private Sub Print()
        Dim mySession As SessionHelper = SessionHelper.GetFromSession

        If mySession.Report.FK_Turma = 0 AndAlso mySession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        PrePrint.Open(AddressOf Print, PrePrint.Opcao.DiaCalculoIdade, PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.Ase, PrePrint.Opcao.MostraProcesso, PrePrint.Opcao.MostrarIdade, PrePrint.Opcao.ComAssinaturaDirector)
    End Sub

    Private _tipo As DownloadContentType
    Private _extensao As String
    Private Sub Print(data As PrePrintDTO)
        _tipo = data.Formato
        _extensao = data.Extensao

        Dim mySession As SessionHelper = SessionHelper.GetFromSession
        ' MyData expects the process flag before the age flag, which matches ComProcesso then
        ' ComIdade here. Swapping them would exchange the two report options.
        Dim myObject = New MyData(mySession.Report.Turmas, mySession.Report.FK_Turma, data.DiaCalculoIdade, data.Ase, data.ComProcesso, data.ComIdade, data.ComAssinaturaDirector)

        'Seleccao de turma em massa
        If mySession.Report.Turmas.Count > 0 Then
            Dim ayncTask = New ASyncTask(300, "", Nothing)
            ' Publishing runs as the completion action, after pages exist for every selected
            ' class.
            ayncTask.Run(AddressOf PrintMassiveData, myObject, New Action(AddressOf DoFinalWork))
        Else 'Seleccao de turma individual
            GenerateReport(myObject)
            DoFinalWork()
        End If
    End Sub

    ''' <summary>
    ''' The shared MyData is retargeted for each key, so every class is printed with the same
    ''' options.
    ''' </summary>
    Private Sub PrintMassiveData(param As Object)
        Dim obj = CType(param, MyData)
        For Each foo In obj.Turmas
            obj.PK_Turma = foo.Key
            GenerateReport(obj)
        Next
    End Sub

    ''' <summary>
    ''' Publishes the accumulated pages and stores the bytes returned by the PDF property.
    ''' </summary>
    Private Sub DoFinalWork()
        _pdf = PublishWithFileName(_send, _tipo, _extensao, NomeReduzidoRelatorio, False)
    End Sub

    ''' <summary>
    ''' Builds one page for obj.PK_Turma. The header and the rows are built from the same subject
    ''' list, so the columns line up.
    ''' </summary>
    Private Sub GenerateReport(obj As MyData)
        Dim serviceImpressao As New InovarServices.EnsinoBasico.Impressao.EB030
        Dim serviceEscola As New EscolaService
        Dim serviceTurma As New InovarServices.EnsinoBasico.TurmaService
        Dim serviceTurmaNL As New TurmaServiceNovoLayout
        Dim serviceCurriculo As New CurriculosService

        Dim designationWorstCase = serviceTurma.DaNomeAnoPelaTurma(obj.PK_Turma)
        Dim disciplinas = serviceTurmaNL.DaListaDeDisciplinasNaTurma(obj.PK_Turma, True, True)

        ' The Using block disposes the listing after the report has received it and the page has
        ' been added.
        Using data = serviceImpressao.Listar(obj.PK_Turma, disciplinas, obj.MySession.AnoLectivo.Inteiro, obj.MyApp.Config.NumPautaTurmaProcesso,
                             obj.MyApp.Config.OrdenarPautaAlfabeticamente, obj.Dia, obj.Ase, obj.MostraProcesso, obj.MostraIdade)

            ' Element 1 of this class's course entry is the course name used in CicloEnsino.
            Dim cursosDTO = serviceCurriculo.DaIDNomeCursoPelasTurmas(New List(Of Integer) From {obj.PK_Turma})(obj.PK_Turma)

            ' CicloEnsino follows the same rule as EB030, appending the year text only when the
            ' course name lacks it. cargoDiretor takes the school's TipoOrgaoGestao.
            Dim report = New Relatorios.Alunos.EB030a(New Relatorios.Alunos.EB030a.Construtor With {
                    .IDRelatorio = NomeReduzidoRelatorio,
                    .Escola = serviceEscola.DaNomeEscolaPelaTurma(obj.PK_Turma),
                    .DT = serviceTurmaNL.DaNomeDT(obj.PK_Turma),
                    .AnoLetivo = obj.MySession.AnoLectivo.Texto,
                    .Ano = serviceTurma.DaNomeAnoTurma(obj.PK_Turma),
                    .Turma = serviceTurma.DaDesignacaoTurma(obj.PK_Turma),
                    .CicloEnsino = If(cursosDTO(1).Contains(designationWorstCase), cursosDTO(1), $"{cursosDTO(1)} - {designationWorstCase}"),
                    .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(serviceTurma.GetFKAnoDaTurma(obj.PK_Turma)),
                    .cargoDiretor = obj.MyApp.Escola.TipoOrgaoGestao
                })

            ' The signature flag goes to AddSource together with the rows.
            report.AddSource(data, obj.MostraAss)

            report.SetCabecalhoDaTabela(GetColumnNames(disciplinas, obj.Ase))
            AddPage(report, _tipo)
        End Using
    End Sub


    ''' <summary>
    ''' Instance member with the same mapping as EB030.GetColumnNames: subjects fill Disc1..DiscN in
    ''' order, and Disc(N+1) holds "ASE" or an empty string.
    ''' </summary>
    Public Function GetColumnNames(data As List(Of InovarServices.DALDTOs.DTODisciplina), ase As Boolean) As NomeDisciplina
        Dim dicionario = New Dictionary(Of String, Object)
        For i As Integer = 1 To data.Count
            Dim disciplina = data(i - 1)
            Dim grupoOpcao As String = InovarServices.EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(disciplina.Fk_GrupoOpcaoDisciplinar, True)
            Dim nomeReduzido = disciplina.NomeReduzido

            ' Trailing dot removal applies only to option-group subjects, and empty names are
            ' guarded before Last is called.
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
    ''' Carries the class selection and the age, process and signature choices through ASyncTask.
    ''' PK_Turma stays writable for the batch loop.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport
        Public ReadOnly Turmas As Dictionary(Of Integer, String)
        Public PK_Turma As Integer
        Public Property Dia As Integer
        Public Property Ase As Boolean
        Public Property MostraIdade As Boolean
        Public Property MostraProcesso As Boolean
        Public Property MostraAss As Boolean

        Public Sub New(_turmas As Dictionary(Of Integer, String), pkTurma As Integer, _dia As Integer, _ase As Boolean, _mostraProcesso As Boolean, _mostraIdade As Boolean, _mostraAss As Boolean)
            Me.MostraAss = _mostraAss
            Turmas = _turmas
            PK_Turma = pkTurma
            Dia = _dia
            Ase = _ase
            MostraIdade = _mostraIdade
            MostraProcesso = _mostraProcesso
        End Sub
    End Class
End Class
