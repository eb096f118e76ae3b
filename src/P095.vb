' Prints FCT attendance sheets for one selected student's placements through a Telerik report.
' Print checks for the student chosen in the session and caches the class, course, student and
' years texts in fields. It then either uses the single placement directly or lets a company
' dialog choose placements, and both paths reach CheckFaltas. CheckFaltas asks whether those
' placements have absences and opens an options dialog whose callback is Imprime. Imprime adds one
' page per placement from the cached fields and _Ldto, then publishes all pages as one file and
' keeps the bytes in _pdf.
Imports Relatorios.Profissional
Imports InovarProfissionalDAL.DAL
Imports InovarMais.Core.Shared
Imports Telerik.Reporting.Processing
Imports Telerik.Reporting
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

Public Class P095
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    Private _send As Boolean = True

    ''' <summary>
    ''' Sets the flag that Imprime hands to PublishWithFileName, then runs the click path.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

#Region "IMPLEMENTAR INTERFACES"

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

    ''' <summary>
    ''' Every ReportDataNeeded value maps to False, and a new dictionary is built on each read.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dictionary As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dictionary(item) = False
            Next

            Return dictionary
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.FormacaoCompetenciasModular}
        End Get
    End Property

    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


#End Region

#Region "CODIGO ESPECIFICO DO RELATORIO"

    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoFCT As New InovarProfissionalDAL.DAL.FCTService

#End Region

    Public Sub New(ByVal nomeMenu As String, Optional NomeRelatorioAutilizar As String = "P095")
        MyBase.New()

        NomeOriginalBotao = NomeRelatorioAutilizar
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeRelatorioAutilizar, NomeRelatorioAutilizar)
        ButtonToolTip = "Folha de assiduidade FCT"

        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub


#Region "Imprimir"

    ''' <summary>
    ''' Print fills these fields and Imprime reads them for every page, so they hold the values from
    ''' the most recent Print.
    ''' </summary>
    Private _NomeCurso As String = ""
    Private _NomeTurma As String = ""

    Private _NomeAluno As String = ""
    Private _AnoInicioFim As String = ""
    ''' <summary>
    ''' The placements to print, set by CheckFaltas either from the student's single placement or
    ''' from the dialog's selection.
    ''' </summary>
    Private _Ldto As New List(Of InovarProfissionalDAL.DALDTOs.DTOAlunosFCTEstagio)

    Private Sub Print()

        Dim Application As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim sessao As SessionHelper = SessionHelper.GetFromSession

        Dim dtoAlunoFCT As InovarProfissionalDAL.DALDTOs.DTOAlunosFCT = sessao.ReportProfissional.Reporting_MatriculaAlunoFCT_MenuAssiduidade
        ' When no student is selected in the attendance menu, nothing is fetched and the cursor is
        ' left untouched.
        If dtoAlunoFCT Is Nothing Then
            MyMsg.W("Não seleccionou o(a) aluno(a).", "Impressões")
            Exit Sub
        End If

        cursor = Cursors.WaitCursor
        Dim IDTurma As Integer = sessao.Report.FK_Turma

        _NomeTurma = ServicoTurma.DaNomeDaTurma(IDTurma, Application.Config_profissional.AnoCurricular123)
        _AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(IDTurma)

        Dim aluno As New InovarProfissionalDAL.DALIDENT.IdentAluno(dtoAlunoFCT.FK_Aluno)
        _NomeAluno = aluno.Nome

        _NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)
        cursor = Cursors.Default

        ' With exactly one placement the dialog is skipped. With zero or several, the company
        ' chooser is filled from the FCT enrolment key and calls CheckFaltas with its selection.
        If dtoAlunoFCT._Estagio.Count = 1 Then
            CheckFaltas(dtoAlunoFCT._Estagio)
        Else
            Dim ec As New JEscolherDadosP023_Empresa ' pode servir para esta também

            ec.PopulateForm(dtoAlunoFCT.PK_MatriculaAlunoFCT)

            ec.PodeImprimir = AddressOf CheckFaltas
            ec.ShowDialog()
        End If

    End Sub

    Private Sub CheckFaltas(Ldto As List(Of InovarProfissionalDAL.DALDTOs.DTOAlunosFCTEstagio))

        _Ldto = Ldto

        Dim servico As New InovarProfissionalDAL.DAL.EmpresaService
        ' Placement keys are made distinct, so for example 7, 7, 9 gives 7 and 9. With an empty
        ' list the absence query is skipped and TemFaltas stays False.
        Dim lista As List(Of Integer) = (From dto In _Ldto Select dto._PKMatriculaAlunoFCTEstagio).Distinct.ToList()
        Dim TemFaltas As Boolean = False
        If lista.Count > 0 Then
            TemFaltas = servico.CheckTemFaltasAssiduidadeAlunoFCT(lista)
        End If
        ' The options dialog is told whether absences exist, and it calls Imprime with the chosen
        ' flags and dates.
        Dim jc As New JEscolherDadosP095
        jc.PodeImprimir = AddressOf Imprime
        jc.PopulateForm(TemFaltas)
        jc.ShowDialog()

    End Sub

    Private Sub Imprime(ComFaltas As Boolean, SemRegistos As Boolean, ImpExcel As Boolean, ImpEntreDatas As Boolean, DataInicio As Date, DataFim As Date, ComAssinaturasTutorOrientador As Boolean, datasDescendentes As Boolean)

        Dim Application As ApplicationHelper = ApplicationHelper.GetFromApplication

        Cursor = Cursors.WaitCursor

        ' Each placement becomes one page added to the pending output, and nothing is delivered
        ' until the loop ends.
        For Each dto In _Ldto

            Dim ListaFaltasAssiduidade As New List(Of Relatorios.Profissional.P095.Formula)
            ' A blank sheet gets 31 empty rows without querying the database, and the hours field
            ' reads CUMPRIDAS.
            If SemRegistos Then
                For i As Integer = 1 To 31
                    ListaFaltasAssiduidade.Add(New Relatorios.Profissional.P095.Formula)
                Next
            Else
                Dim DT As DataTable = ServicoFCT.DaFolhaAssiduidadeFCT(dto._PKMatriculaAlunoFCTEstagio, ImpEntreDatas, DataInicio, DataFim)

                ' A placement with no attendance rows adds no page.
                If DT.Rows.Count = 0 Then Continue For
                ' When absences are excluded, the rows with a nonzero Faltou are first collected
                ' into an array and then removed from the table. For example, rows with Faltou 0,
                ' 1, 0 leave two rows.
                If ComFaltas = False Then
                    Dim Selecao As DataRow() = DT.Select("Faltou <> 0")
                    For i As Integer = 0 To Selecao.Count - 1
                        DT.Rows.Remove(Selecao(i))
                    Next
                End If

                ListaFaltasAssiduidade = DT.ToTypedList(Of Relatorios.Profissional.P095.Formula)
                ' The list is reversed unless datasDescendentes is set, so the two choices give
                ' opposite orders of the rows as the query returned them.
                If Not datasDescendentes Then ListaFaltasAssiduidade.Reverse()
            End If

            Dim _Dados As New Relatorios.Profissional.P095.Construtor
            _Dados.Aluno = _NomeAluno
            _Dados.AnoInicioFim = _AnoInicioFim
            _Dados.AnoLetivo = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto
            ' The range text appears only when a date range was asked for, with both dates
            ' zero-padded as day, month and year.
            _Dados.EntreDatas = If(ImpEntreDatas, "(entre " & DataInicio.To_ddmmyyyy_ZeroPadded & " e " & DataFim.To_ddmmyyyy_ZeroPadded & ")", "")
            _Dados.Horas = If(SemRegistos, "CUMPRIDAS", "")
            _Dados.MostraAssinaturas = ComAssinaturasTutorOrientador
            _Dados.NomeCurso = _NomeCurso
            _Dados.NomeEmpresa = dto._NomeEmpresa
            _Dados.NomeMod = "Mod. P095"
            _Dados.NomeTurma = _NomeTurma
            _Dados.Empresa = Application.Config_profissional.NomeEmpresaNosRelatorios
            _Dados.MostraLicenciamento = Application.Config_profissional.MostraLicencaNosRelatorios
            _Dados.EscolaLicenciada = Application.Config_profissional.LicenciadoNosRelatorios
            _Dados.SemRegistos = SemRegistos
            Dim Elreport As New Relatorios.Profissional.P095(_Dados)
            Elreport.AddSource(ListaFaltasAssiduidade)
            ' Every page uses the same format: Excel when ImpExcel is set, PDF otherwise.
            AddPage(Elreport, If(ImpExcel, DownloadContentType.EXCEL, DownloadContentType.PDF), False)
        Next
        ' After the loop, all pages are published under the name FolhaAssiduidadeFCT in the format
        ' the pages used, and the returned bytes are kept for the PDF property.
        _pdf = PublishWithFileName(_send, If(ImpExcel, DownloadContentType.EXCEL, DownloadContentType.PDF), "", "FolhaAssiduidadeFCT", False)
        Me.Cursor = Cursors.Default
    End Sub

#End Region


End Class
