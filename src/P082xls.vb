' Builds a recovery-period enrolment form for each student and exports it as Excel. A button click
' or Print(send) opens a selection dialog. Its callback copies school and session settings into
' fields and fills the student ID list: either every student registered for the active recovery
' period or the single student selected in the session report. An async task then fills and
' exports one Crystal report per student into a stream list. The completion step shows any error,
' or delivers one .xls or a .zip of several, by download or by publishing on the bus according to
' the send flag.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarDestaques
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarServices
Imports System.Data.SqlClient
Imports System.IO
Imports System.Data
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL
Imports InovarServices.EnsinoBasico
Imports i9.Services

Public Class P082xls
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' The school service resolves ButtonText from the menu name. The private Print is registered
    ''' as the click action, so a click and Print(send) open the same dialog.
    ''' </summary>
    Sub New(ByVal nomeMenu As String)
        MyBase.New()
        NomeOriginalBotao = "P082xls"
        ButtonToolTip = "Boletim de inscrição (formato excel)"
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' True delivers through SendFile and False publishes on the bus. The value stays as
    ''' Print(send) set it until MostrarPDFGerado resets it after delivering.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the last delivered bytes, which are either one .xls or a zip of several, and is
    ''' exposed through PDF.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' The flag is stored before the dialog opens because delivery happens later in
    ''' MostrarPDFGerado, which reads _send.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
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

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is mapped to False in a new dictionary on each read.
            Dim Dados As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each Item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                Dados(Item) = False
            Next
            Return Dados
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        ' Nothing is generated until the dialog calls CheckImpressao with the all-students and
        ' print-date/time choices.
        Dim Imp As New JEscolherDadosP082 With {.PodeImprimir = AddressOf CheckImpressao}
        Imp.ShowDialog()
    End Sub

    ''' <summary>
    ''' These service instances live with the button and are reused by CheckImpressao and GeraMapa
    ''' on every print.
    ''' </summary>
    Private sEpRecup As New ProvasRecuperacaoService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoAluno As New InovarProfissionalDAL.DAL.AlunoService
    Private ServicoCurso As New CursoService


    ''' <summary>
    ''' CheckImpressao fills these fields before the async task starts, and GeraMapa reads only
    ''' these fields rather than the session or application objects.
    ''' </summary>
    Private _AnoLectivoInteiro As Integer = 0
    Private _IDDaEscola As Integer = 0
    Private _ConfigOrdemNAturalModulos As Boolean = True
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private _LIdAlunos As List(Of Integer) = New List(Of Integer)
    Private _ImpDataHora As Boolean = False
    Private _Epoca As DTOEpocasRecuperacao = Nothing

    ''' <summary>
    ''' Gets one exported Excel stream for each student that had rows. Its count decides between a
    ''' single file and a zip.
    ''' </summary>
    Private _ListaPDF As New List(Of IO.Stream)
    Private _AnoCurricular123 As Boolean = False

    ''' <summary>
    ''' Non-empty only when GeraMapa caught an exception, in which case it holds the message and
    ''' stack trace that MostrarPDFGerado shows instead of delivering anything.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""


    Private Sub CheckImpressao(ByVal TodosAlunos As Boolean, ByVal ImpDataHora As Boolean)
        Dim Session As SessionHelper = SessionHelper.GetFromSession
        Dim Config As ApplicationHelper = ApplicationHelper.GetFromApplication()

        _LogotiposRelatoriosDataTable = Config.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = Config.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = Session.AnoLectivoProfissional.AnoLectivoTexto
        _AnoLectivoInteiro = Session.AnoLectivoProfissional.AnoLectivoInteiro
        _LicenciadoNosRelatorios = Config.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = Config.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = Config.Config_profissional.MostraLicencaNosRelatorios
        _IDDaEscola = Config.Escola.ID
        _ConfigOrdemNAturalModulos = Config.Config_profissional.ConfigOrdemNAturalModulos
        _AnoCurricular123 = Config.Config_profissional.AnoCurricular123
        _ImpDataHora = ImpDataHora

        ' Both lists are cleared so a repeated print does not carry IDs or streams over from the
        ' previous run.
        _LIdAlunos.Clear()
        _ListaPDF.Clear()

        ' The active period is needed in both branches: here for the student list, and later in
        ' GeraMapa for the data query and the printed period name.
        _Epoca = sEpRecup.DaEpocaRecuperacaoActiva(_IDDaEscola, _AnoLectivoInteiro)

        If TodosAlunos = True Then

            For Each Aluno As DTOAlunosProvaRecuperacao In sEpRecup.DaListaAlunosProvaRecuperacaoWeb(_Epoca.PK_EpocaRecuperacao)

                _LIdAlunos.Add(Aluno.FK_Aluno)

            Next

        Else

            ' A FK_Aluno of 0 means no student is chosen, so the method returns before starting
            ' the task and nothing is generated.
            If Session.Report.FK_Aluno = 0 Then
                MyMsg.W("Não indicou o(a) Aluno(a) que pretende imprimir.", "Impressões")
                Return
            End If

            _LIdAlunos.Add(Session.Report.FK_Aluno)
        End If

        ' GeraMapa is the task body and MostrarPDFGerado runs after it. Results pass between them
        ' only through the fields.
        StartAsyncTask(AddressOf GeraMapa, AddressOf MostrarPDFGerado, 300, "", Nothing)
    End Sub


    Private Sub GeraMapa()
        _ErroBarraProgresso = ""

        ' A single Try wraps the whole loop, so the first exception stops the remaining students.
        ' Finally marks the task finished on every path.
        Try

            For i As Integer = 0 To _LIdAlunos.Count - 1
                Dim dt As New DataTable
                Dim Flux As IO.Stream = Nothing


                Dim FK_Aluno As Integer = _LIdAlunos(i)
                Dim NomeAluno As String = ""

                Dim IdentAluno As New InovarProfissionalDAL.DALIDENT.IdentAluno(FK_Aluno)

                ' Printed as process number, then " - ", then name, for example "123 - Name".
                NomeAluno = IdentAluno.NumeroProcesso & " - " & IdentAluno.Nome

                ' The student's turma for the current year is looked up only to get the course
                ' name printed on the form.
                Dim fk_turma As Integer = ServicoAluno.DaIDTurmaAluno(FK_Aluno, _AnoLectivoInteiro)
                Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(fk_turma)

                dt = ServicoImpressoes.ImprimirMapa082(_Epoca.PK_EpocaRecuperacao, FK_Aluno, _ConfigOrdemNAturalModulos, _ImpDataHora, _AnoCurricular123)

                ' A student with no rows produces no file. If every student is skipped,
                ' MostrarPDFGerado reports that there is no data.
                If dt.Rows.Count = 0 Then
                    Continue For
                End If

                Dim rd As ReportDocument = Nothing

                ' With the date/time option the P082a layout is used, otherwise the P082 layout.
                If _ImpDataHora = True Then
                    rd = New P082a_BoletimInscricao_EpocaRecuperacao
                Else
                    rd = New P082_BoletimInscricao_EpocaRecuperacao
                End If

                ' Using disposes the report after the export, and only the exported stream is
                ' kept.
                Using rd
                    rd.Database.Tables(0).SetDataSource(dt)
                    rd.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                    rd.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                    ' Text formula values are passed through FazTexto and wrapped in single quotes
                    ' to form Crystal string literals. Boolean formulas instead receive CStr
                    ' output, True or False, without quotes.
                    rd.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) + "'"

                    rd.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"
                    rd.DataDefinition.FormulaFields("NumEpocaRecuperacao").Text = "'" & UtilsProfissional.FazTexto(_Epoca.Nome_Epoca) & "'"
                    rd.DataDefinition.FormulaFields("NomeAluno").Text = "'" & UtilsProfissional.FazTexto(NomeAluno) & "'"
                    rd.DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
                    rd.DataDefinition.FormulaFields("RelatorioExcel").Text = "" + CStr(False) + ""


                    ' Subreport 1 carries the model label and the licensing texts. Subreport 0
                    ' carries the school name. Both take the logo table.
                    rd.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P082'"
                    rd.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
                    rd.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
                    rd.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" + CStr(_MostraLicencaNosRelatorios) + ""

                    Flux = rd.ExportToStream(ExportFormatType.Excel)
                    If Flux IsNot Nothing Then _ListaPDF.Add(Flux)

                End Using

            Next
        Catch ex As Exception
            _ErroBarraProgresso = ex.Message.ToString & vbCrLf & vbCrLf & ex.StackTrace.ToString
        Finally
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    Private Sub MostrarPDFGerado()

        ' An error takes precedence over any streams already exported.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.W(_ErroBarraProgresso, "")
            Return
        End If

        If _ListaPDF.Count = 0 Then
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Return
        End If


        ' One stream is delivered as a plain .xls. Two or more are compressed, with .xls entry
        ' extensions, into a single .zip under the same base name.
        If _ListaPDF.Count = 1 Then
            _pdf = _ListaPDF(0).ToByteArray
            If _send Then SendFile(_pdf, "Boletim_Inscricao_EpocaRecuperacao.xls", DownloadContentType.Excel) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Boletim_Inscricao_EpocaRecuperacao", ".xls", DownloadContentType.Excel))
        Else
            _pdf = Zip.CompressStreamsToByteArray(_ListaPDF, ".xls")
            If _send Then SendFile(_pdf, "Boletim_Inscricao_EpocaRecuperacao.zip", DownloadContentType.Excel) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Boletim_Inscricao_EpocaRecuperacao", ".zip", DownloadContentType.Excel))
        End If
        ' Resets delivery to download for the next click. The early returns on error or no data
        ' leave _send unchanged.
        _send = True

    End Sub


End Class
