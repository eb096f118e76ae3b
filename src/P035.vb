' Builds a qualifications record ("Ficha de Habilitações") as PDF, either for the student in the
' report session or for every student of the session class. Print opens a selection dialog, and
' the dialog calls ConfiguraImpressao. ConfiguraImpressao copies the session and application
' settings into fields, then starts GeraMapas through StartAsyncTask with Result as its callback.
' GeraMapas calls the shared GerarMapa_P035 once per student and collects the PDF streams in
' _ListaPDF. Result merges the streams into one PDF, then either sends it to the browser or
' publishes it on the bus, depending on _send.
Imports System.IO
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL
Imports InovarServices.Profissional
Imports InovarProfissionalDAL.DALIDENT
Imports Gizmox.WebGUI.Forms

Public Class P035
    Inherits ButtonReport_Profissional

    Implements IAmReportButton

    ''' <summary>
    ''' NomeOriginalBotao must be set before ButtonText, because it is passed to
    ''' DevolveNomeRelatorioComCertificado twice.
    ''' </summary>
    Public Sub New(nomeMenu As String)

        'As primeiras Colunas do Botão no Certificado
        NomeOriginalBotao = "P035"

        ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao) '"Ficha de Habilitações"
        ButtonToolTip = "Ficha de Habilitações"

        SetActionToPrintClick(AddressOf [Print])
    End Sub

#Region " Interface "

    ''' <summary>
    ''' Defaults to True, meaning download. Result sets it back to True on every exit, so a click
    ''' that does not go through Print(send) always downloads.
    ''' </summary>
    Private _send As Boolean = True

    Public Sub [Print](send As Boolean) Implements IAmReportButton.Print
        _send = send
        [Print]()
    End Sub

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value maps to False, so this report asks the host for no extra data.
    ''' </summary>
    ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim retVal = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each en As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                retVal(en) = False
            Next

            Return retVal
        End Get
    End Property

    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' Filled only by Result after a successful merge; it stays Nothing until then.
    ''' </summary>
    Private _pdf As Byte()

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

#End Region

    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    ''' <summary>
    ''' These fields hold a snapshot taken by ConfiguraImpressao, so GeraMapas and GerarMapa_P035
    ''' read these copies instead of going back to the session.
    ''' </summary>
    Private _ReportingFK_Turma As Integer = 0
    Private _IDAluno As Integer = 0
    Private _NumeroProcesso As Integer = 0
    Private _AnoLectivoInteiro As Integer = 0
    Private _AnoLectivoTexto As String = ""
    Private _IDEscola As Integer = 0
    Private _ConfigOrdemNAturalModulos As Boolean = False
    Private _NomeEscolaImpressao As String = ""
    Private _LogotiposRelatoriosDataTable As DataTable = New DataTable
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean
    Private _ListaPDF As List(Of Stream) = New List(Of Stream)
    Private _TodosAlunos As Boolean
    Private _AnoCurricular123 As Boolean = False
    Private _CodigoEscolaMISI As String = ""

    ''' <summary>
    ''' The dialog calls ConfiguraImpressao through the PodeImprimir delegate; nothing is generated
    ''' if it never fires.
    ''' </summary>
    Private Sub [Print]()
        Dim frm As New JEscolherAluno_Todos_SeleccionadoProfissional
        frm.PodeImprimir = AddressOf Me.ConfiguraImpressao
        frm.ShowDialog()
    End Sub

    Private Sub ConfiguraImpressao(Todos As Boolean, ImpWord As Boolean, ImpExcel As Boolean,
                                   AssinaturaServicosAdministracaoEscolar As Boolean, nomeReduzido As Boolean)
        Dim SessionVars = SessionHelper.GetFromSession()
        Dim AppVars = ApplicationHelper.GetFromApplication()

        ' Obtem Variáveis de Sessão e Aplicação:
        _ReportingFK_Turma = SessionVars.Report.FK_Turma
        _IDAluno = SessionVars.Report.FK_Aluno
        _AnoLectivoInteiro = SessionVars.AnoLectivoProfissional.AnoLectivoInteiro
        _AnoLectivoTexto = SessionVars.AnoLectivoProfissional.AnoLectivoTexto
        _IDEscola = AppVars.Escola.ID
        _ConfigOrdemNAturalModulos = AppVars.Config_profissional.ConfigOrdemNAturalModulos
        _NomeEscolaImpressao = AppVars.Escola_Profissional.NomeImpressao
        _LogotiposRelatoriosDataTable = AppVars.Escola_Profissional.LogotiposRelatoriosDataTable
        _LicenciadoNosRelatorios = AppVars.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = AppVars.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = AppVars.Config_profissional.MostraLicencaNosRelatorios

        ' Clearing drops the streams of the previous run, so the merge contains only the students
        ' of this run.
        _ListaPDF.Clear()

        _AnoCurricular123 = AppVars.Config_profissional.AnoCurricular123
        _TodosAlunos = Todos
        _CodigoEscolaMISI = AppVars.Escola_Profissional.CodigoMISI

        AbreProgresso()

    End Sub

    Private Sub AbreProgresso()

        Me.Cursor = Cursors.WaitCursor

        ' GeraMapas runs as the task and Result is its completion routine; GeraMapas must call
        ' SetAsyncTaskAsFinished for Result to follow.
        Me.StartAsyncTask(AddressOf Me.GeraMapas, AddressOf Me.Result, 300, "", Nothing)

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Carries exception text from GeraMapas to Result; an empty or blank value means success.
    ''' </summary>
    Dim _ErroBarraProgresso As String = ""
    Private Sub GeraMapas()

        ' Obtem dados para o Relatório:

        _ErroBarraProgresso = ""
        ' An exception stops the loop at the failing student. Streams already added stay in
        ' _ListaPDF, but Result shows the error and does not merge them.
        Try

            Dim Stream As Stream

            If _TodosAlunos Then

                Dim LTA As List(Of InovarProfissionalDAL.DALDTOs.DTOListaAlunosDirectorTurma)
                LTA = ServicoTurma.DaListaAlunosTurma(_ReportingFK_Turma)

                For Each itm In LTA

                    ' _IDAluno is overwritten for each student, so after the loop it holds the
                    ' last student of the list.
                    _IDAluno = itm.FK_Aluno
                    _NumeroProcesso = itm.Processo

                    Stream = GerarMapa_P035(_IDAluno, _NumeroProcesso, _AnoLectivoInteiro, _AnoLectivoTexto, _IDEscola, _ConfigOrdemNAturalModulos, _NomeEscolaImpressao, _LogotiposRelatoriosDataTable, _LicenciadoNosRelatorios, _NomeEmpresaNosRelatorios, _MostraLicencaNosRelatorios, _AnoCurricular123, _CodigoEscolaMISI)
                    ' A Nothing stream is skipped, so Result sees an empty list only when no
                    ' report was exported.
                    If Stream IsNot Nothing Then
                        _ListaPDF.Add(Stream)
                    End If

                Next

            Else

                ' In single-student mode the process number comes from IdentAluno, because the
                ' session provides only the student id.
                Dim alu As New IdentAluno(_IDAluno)
                _NumeroProcesso = alu.NumeroProcesso
                Stream = GerarMapa_P035(_IDAluno, _NumeroProcesso, _AnoLectivoInteiro, _AnoLectivoTexto, _IDEscola, _ConfigOrdemNAturalModulos, _NomeEscolaImpressao, _LogotiposRelatoriosDataTable, _LicenciadoNosRelatorios, _NomeEmpresaNosRelatorios, _MostraLicencaNosRelatorios, _AnoCurricular123, _CodigoEscolaMISI)
                If Stream IsNot Nothing Then
                    _ListaPDF.Add(Stream)
                End If

            End If

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally

            ' Runs on success and failure alike, so Result is always reached.
            Me.SetAsyncTaskAsFinished()
        End Try

    End Sub

    ''' <summary>
    ''' Shared and driven only by its parameters. It finds the student's class for the year, builds
    ''' the data table, fills a Crystal report and returns it exported as a PDF stream.
    ''' </summary>
    Public Shared Function GerarMapa_P035(IDAluno As Integer, Processo As Integer, AnoLectivoInteiro As Integer, AnoLectivoTexto As String,
                                           IDEscola As Integer, ConfigOrdemNAturalModulos As Boolean,
                                           NomeEscolaImpressao As String, LogotiposRelatoriosDataTable As DataTable, LicenciadoNosRelatorios As String,
                                           NomeEmpresaNosRelatorios As String, MostraLicencaNosRelatorios As Boolean, AnoCurricular123 As Boolean, CodigoEscolaMISI As String) As Stream

        Dim ServicoCurso As New CursoService
        Dim mapa As Stream = Nothing
        Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
        Dim ServicoAluno As New InovarProfissionalDAL.DAL.AlunoService
        Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

        Dim DT As New DataTable
        Dim IDTurma As Integer
        Dim NomeTurma As String = ""

        Dim ListaTurmas = ServicoAluno.DaAnoTurmaAluno(IDAluno, AnoLectivoInteiro)
        ' With no class for the year, IDTurma stays 0 and NomeTurma stays empty, and the data and
        ' course lookups run with class 0.
        If ListaTurmas.Count <> 0 Then
            ' Only the first entry is used, split on "#". Fields 0 and 1 form the name and field 2
            ' is the id: "12#A#345" gives NomeTurma "12 A" and IDTurma 345. A non-numeric field 2
            ' throws in the implicit conversion.
            Dim Separador() As String = Split(ListaTurmas(0), "#")
            IDTurma = Separador(2)
            NomeTurma = Separador(0) & " " & Separador(1)
        End If

        DT = ServicoImpressoes.ImprimirFichaHabilitacoes(IDAluno, Processo, IDTurma, IDEscola, ConfigOrdemNAturalModulos, AnoCurricular123, CodigoEscolaMISI)

        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        ' The report is disposed when the Using block ends; the exported stream is returned after
        ' that.
        Using rpt As New P035_Ficha_Habilitacoes

            ' Table 0 of the main report gets the student data; both subreports get the school
            ' logos table.
            rpt.Database.Tables(0).SetDataSource(DT)
            rpt.Subreports(0).Database.Tables(0).SetDataSource(LogotiposRelatoriosDataTable)
            rpt.Subreports(1).Database.Tables(0).SetDataSource(LogotiposRelatoriosDataTable)

            ' Crystal formula text must be a quoted string literal, hence the single quotes; names
            ' pass through FazTexto, while year values are inserted as they are.
            rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(NomeEscolaImpressao) & "'"
            rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"
            rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & AnoLectivoTexto & "'"
            rpt.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"

            rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P035'"
            rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(LicenciadoNosRelatorios) & "'"
            rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(NomeEmpresaNosRelatorios) & "'"
            ' Concatenating the Boolean with "" gives the text True or False as the formula.
            rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = MostraLicencaNosRelatorios & ""

            mapa = rpt.ExportToStream(ExportFormatType.PortableDocFormat)
        End Using

        Return mapa

    End Function

    Private Sub Result()

        ' The order of checks is error first, then empty result, then merge, and each early exit
        ' also resets _send.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            _send = True
            Exit Sub
        End If

        ' Envia Relatório:
        If _ListaPDF.Count = 0 Then
            MyMsg.W("Não existem dados para Imprimir.", "Impressões")
            _send = True
            Exit Sub
        End If

        ' All collected streams become one PDF byte array, which the PDF property exposes to the
        ' host.
        _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
        ' When sending, the PDF goes to the browser as Ficha_Habilitacoes.pdf; otherwise the bytes
        ' are published with the session id for the host to print.
        If _send Then SendFile(_pdf, "Ficha_Habilitacoes.pdf", DownloadContentType.WordInFrame) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ficha_Habilitacoes", ".pdf", DownloadContentType.WordInFrame))
        _send = True

    End Sub

End Class
