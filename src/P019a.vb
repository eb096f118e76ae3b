' Builds a printable certificate of attendance for one student in the professional-education
' stream and exposes the rendered file through the IAmReportButton contract. A click runs Print,
' which reads the student and class IDs from the session and opens a format chooser. The chooser
' calls GeraMapa, which starts Imprime as a background task and MostraResultado as its
' continuation. Imprime fills the report with data and formula fields and logs the sensitive-data
' access. Imprime hands errors to MostraResultado through _ErroBarraProgresso, and MostraResultado
' either shows the error or publishes the result into _pdf. The chosen options, the IDs and the
' caller IP are all kept in fields between these steps.
Imports InovarServices.EnsinoBasico
Imports EnsinoBasico.UtilsProfissional
Imports InovarPortalAlunos.MembershipRolesProfiles
Imports MembershipRolesProfiles.RGPD
Imports InovarAlunos
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALIDENT
Imports InovarServices
Imports InovarMais.Core

Public Class P019a
    Inherits ButtonReport_Profissional
    Implements IAmReportButton, IHaveDadosSensiveis

#Region "vars"

    ''' <summary>
    ''' Handed to Publish in MostraResultado; only the public Print(send) overload changes it, so a
    ''' plain button click reuses the last value.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Stays Nothing until MostraResultado runs without an error message; the PDF property returns
    ''' it as is.
    ''' </summary>
    Private _pdf As Byte()

    ''' <summary>
    ''' Overwritten from the session's report selection on every Print; a class ID of 0 means none
    ''' was chosen, and Imprime may then fill it in from enrollment data.
    ''' </summary>
    Private _IDAluno As Integer = 0
    Private _IDTurma As Integer = 0
    ''' <summary>
    ''' Set by GeraMapa; Imprime reads only Formato, while Publish receives the whole object.
    ''' </summary>
    Private _Opcoes As PrePrintDTO

    Private app As ApplicationHelper = ApplicationHelper.GetFromApplication
    ''' <summary>
    ''' Captured when the button is built; the private Print declares a local of the same name, but
    ''' Imprime and SaveRGPD go through this field or the session directly.
    ''' </summary>
    Private mySession As SessionHelper = SessionHelper.GetFromSession

    Private ServicoImpressoes As New ImpressoesServiceNew
    Private ServicoHabilitacoes As New InovarProfissionalDAL.DAL.HabilitacaoService

    Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
    Private ServicoCurso As New CursoService
    Private ServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService

#End Region

    Public Sub New(nomeMenu As String)

        NomeOriginalBotao = "P019a"
        ButtonToolTip = "Certificado de frequência"
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao) 'NOMENCLATURA NOVA

        ' The click runs the private, parameterless Print, so _send keeps its current value.
        SetActionToPrintClick(AddressOf Print)

    End Sub

    ''' <summary>
    ''' Lets a caller decide the flag passed to Publish before running the same flow as a click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private _ErroBarraProgresso As String = ""

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property


    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every enum value is added as False first, so callers find every key present and only
            ' Aluno and Turma marked as needed.
            Dim Result As New System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                Result(value) = False
            Next
            Result(ReportDataNeeded.Aluno) = True
            Result(ReportDataNeeded.Turma) = True
            Return Result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}

        End Get
    End Property


    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


    'Invoca a janela de escolha do formato de impressão
    Private Sub Print()

        ' These users get no report and no message.
        If SessionHelper.GetFromSession.User.E_INOVAR Then
            Exit Sub
        End If

        Dim mySession As SessionHelper = SessionHelper.GetFromSession

        _IDAluno = mySession.Report.FK_Aluno
        _IDTurma = mySession.Report.FK_Turma

        ' The IP is read here, before the background task starts, and SaveRGPD uses it later.
        _IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)

        ' Only the student is required; a missing class is resolved in Imprime.
        If _IDAluno = 0 Then
            MyMsg.W("Não existe nenhum aluno para imprimir.", "Impressões")
            Exit Sub
        End If

        ' The chooser offers PDF and DOC and calls GeraMapa with the user's choice.
        PrePrint.Open(AddressOf GeraMapa, PrePrint.Opcao.PDF_DOC)

    End Sub

    'Gera o mapa em função da escolha do formato de impressão
    Private Sub GeraMapa(data As PrePrintDTO)
        _Opcoes = data

        ' Exceptions are caught inside Imprime, so MostraResultado learns of failures only through
        ' _ErroBarraProgresso.
        StartAsyncTask(AddressOf Imprime, AddressOf MostraResultado)

    End Sub


    Private _Result As IO.Stream = Nothing

    Private Sub Imprime()

        Dim anolectivo As Integer = mySession.AnoLectivoProfissional.AnoLectivoInteiro
        Dim FKEscola As Integer = app.Escola.ID
        Dim OrdemNaturalModulos As Boolean = app.Config_profissional.ConfigOrdemNAturalModulos
        Dim inicioAnoLectivo As DateTime = mySession.AnoLectivoProfissional.AnoLectivoInicio1Periodo
        Dim fimAnoLectivo As DateTime = mySession.AnoLectivoProfissional.AnoLectivoFim3Periodo


        Dim LogotiposRelatorios As DataTable = app.Escola_Profissional.LogotiposRelatoriosDataTable
        Dim NomeImpressao = app.Escola_Profissional.NomeImpressao

        Dim DesignacaoChefeServicos As String = app.Escola.TipoChefeServicosAdministrativos
        Dim Chefe As String = app.Escola.NomeChefeServicos
        Dim EscolaLicenciada As String = app.Config_profissional.LicenciadoNosRelatorios
        Dim Empresa As String = app.Config_profissional.NomeEmpresaNosRelatorios
        Dim ConcelhoEscola As String = app.Escola_Profissional.EscolaConcelhoFreguesiaImprimir
        Dim MostraLicenciamento As Boolean = app.Config_profissional.MostraLicencaNosRelatorios

        Dim MostraPaginacao As Boolean = True
        Dim AnoCurricular123 As Boolean = app.Config_profissional.AnoCurricular123

        ' Cleared so that an error from an earlier run does not block this one.
        _ErroBarraProgresso = ""



        Try


            Dim Tabela As New DataTable

            If _IDTurma = 0 Then
                ' The returned list holds the class ID at index 0 and the school year at index 1;
                ' if it is empty, _IDTurma stays 0 and the report is built with 0.
                Dim DadosMatricula = ServicoMatricula.DaDadosMatriculaAluno(_IDAluno, anolectivo, _IDTurma)
                If DadosMatricula.Count <> 0 Then
                    _IDTurma = DadosMatricula(0)
                    Dim AnoEscolaridadeAluno As Integer = DadosMatricula(1)
                End If

            Else

                Dim IDMatricula = ServicoMatricula.DaIDMatriculaAluno(_IDAluno, _IDTurma, "")

            End If


            Dim dadosAluno_ident As New IdentAluno(_IDAluno)

            Tabela = ServicoImpressoes.ImprimirCertificadoFrequencia_P019a(_IDAluno, dadosAluno_ident.Nome, dadosAluno_ident.NumeroProcesso, _IDTurma, FKEscola, OrdemNaturalModulos,
                                                                            AnoCurricular123, app.Escola_Profissional.CodigoMISI)

            ' No error is recorded here, so no page is added and no RGPD log is written, but
            ' MostraResultado still calls Publish.
            If Tabela.Rows.Count = 0 Then
                Exit Sub
            End If

            ' The access is logged once data exists and before rendering, so it stays logged even
            ' if building the report fails afterwards.
            SaveRGPD(New List(Of Integer) From {_IDAluno})

            ' The day is not zero-padded, so a school municipality "X" on the 5th gives "X, 5 de
            ' <month name> de <year>".
            Dim DataAssinatura As String = ConcelhoEscola + ", " + CStr(DateTime.Now.Day) + " de " + InovarProfissionalDAL.DAL.UtilService.DaNomeMes(DateTime.Now.Month, False, True) + " de " + CStr(DateTime.Now.Year)
            Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)

            Using Report As New P019a_Certificado

                ' The main table gets the certificate rows, and both subreports get the same logo
                ' table.
                Report.Database.Tables(0).SetDataSource(Tabela)
                Report.Subreports(0).Database.Tables(0).SetDataSource(LogotiposRelatorios)
                Report.Subreports(1).Database.Tables(0).SetDataSource(LogotiposRelatorios)

                Dim strConcelhoFreguesiaPais As String = New InovarProfissionalDAL.DAL.AlunoService().GetTextoFreguesiaConcelho_OU_Pais_ParaReports(dadosAluno_ident)
                ' Dados do doc. Identificacao
                Dim TipoDocIdentificacao As String = ""
                ' When the student has no document type or no other document number, each value
                ' stays an empty string.
                Dim NumeroDocIdentificacao As String = ""

                ' Id_TipoDocIdent
                If dadosAluno_ident.Id_TipoDocIdentHasValue Then
                    TipoDocIdentificacao = ServicoUtil.DaTipoIdentificacao(dadosAluno_ident.Id_TipoDocIdent, False)
                End If

                ' Outro DocIdent
                If dadosAluno_ident.OutroDocIdent IsNot DBNull.Value Then
                    NumeroDocIdentificacao = dadosAluno_ident.OutroDocIdent
                End If

                ' Text formulas are wrapped in single quotes so the report reads them as string
                ' literals; most free text passes through FazTexto first, but the type,
                ' designation, date and process number are inserted directly.
                Report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(NomeImpressao) & "'"

                Report.DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(NomeImpressao) & "'"
                Report.DataDefinition.FormulaFields("NomeCurso").Text = "'" & FazTexto(NomeCurso) & "'"
                Report.DataDefinition.FormulaFields("Nome").Text = "'" & FazTexto(dadosAluno_ident.Nome) & "'"
                Report.DataDefinition.FormulaFields("NumeroProcesso").Text = "'" & CStr(dadosAluno_ident.NumeroProcesso) & "'"
                Report.DataDefinition.FormulaFields("DataNascimento").Text = "'" & dadosAluno_ident.Nascimento.ToShortDateString() & "'"
                Report.DataDefinition.FormulaFields("TipoIdentificacao").Text = "'" & TipoDocIdentificacao & "'"
                Report.DataDefinition.FormulaFields("NumeroIdentificacao").Text = "'" & FazTexto(NumeroDocIdentificacao) & "'"
                Report.DataDefinition.FormulaFields("NomePai").Text = "'" & FazTexto(dadosAluno_ident.Pai) & "'"
                Report.DataDefinition.FormulaFields("NomeMae").Text = "'" & FazTexto(dadosAluno_ident.Mae) & "'"
                Report.DataDefinition.FormulaFields("FreguesiaConcelhoPais").Text = "'" & FazTexto(strConcelhoFreguesiaPais) & "'"
                Report.DataDefinition.FormulaFields("NomeServicos").Text = "'" & FazTexto(Chefe) & "'"
                Report.DataDefinition.FormulaFields("DesignacaoServicos").Text = "'" & DesignacaoChefeServicos & "'"
                Report.DataDefinition.FormulaFields("DataAssinatura").Text = "'" & DataAssinatura & "'"
                ' Boolean formulas are left unquoted, so CStr supplies True or False.
                Report.DataDefinition.FormulaFields("MostraPaginacao").Text = CStr(MostraPaginacao) & ""

                Report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P019a'"
                Report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(EscolaLicenciada) & "'"
                Report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(Empresa) & "'"
                Report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = CStr(MostraLicenciamento) & ""

                ' The page is added inside the Using block, before the report object is disposed.
                AddPage(Report, _Opcoes.Formato)

            End Using

        Catch ex As Exception
            ' The full exception text, including the stack, is kept for MostraResultado to
            ' display.
            _ErroBarraProgresso = ex.ToString

        Finally

            ' Runs on success, early exit and failure alike, so the continuation is always
            ' signalled.
            SetAsyncTaskAsFinished()
        End Try

    End Sub

    Private Sub MostraResultado()

        ' Trim makes a whitespace-only message count as no error.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        _pdf = Publish(_send, _Opcoes, True)

    End Sub

    ''' <summary>
    ''' Set in Print and read by SaveRGPD, which runs inside the background task.
    ''' </summary>
    Dim _IP As String = ""

    ''' <summary>
    ''' Records one log entry for the given students, naming the printed sensitive fields, the
    ''' caller IP, the report as "short name-long name" and the current user.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))

        Dim CamposSensiveis As List(Of String) = New List(Of String) From {"Data Nascimento", "Número Identificação", "Nome Pai", "Nome Mãe", "Freguesia Naturalidade", "Concelho Naturalidade"}
        Dim LEntidades = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)

        Dim LLogs As New List(Of RGPD_Log)

        Dim _NomeRelatorio As String = $"{Me.NomeReduzidoRelatorio}-{Me.NomeExtensoRelatorio}"
        LLogs.Add(RGPD_Helper.BuildLog(_IP, _NomeRelatorio, LEntidades, CamposSensiveis, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        If LLogs.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(LLogs)

    End Sub

End Class
