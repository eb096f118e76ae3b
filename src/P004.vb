' Builds a class roster report for one class, a chosen set of classes or every class of the school
' year. It exports the report as PDF, Word or Excel and either downloads it or publishes it on the
' message bus. Print checks the session selection and opens an options dialog whose callback,
' ImprimeMapa, copies the options plus session and application settings into fields and starts an
' async task. The task (AbreProgresso) calls PrepareRelatorio for each class, which calls
' GeraReport for each block of subjects and collects the streams in _ListaPDF; MostrarPDFGerado
' then delivers them. The shared GetDados and GetColumnNames build equivalent data for the EB030
' report model without using instance fields.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Gizmox.WebGUI.Forms
Imports i9.Services.Reports
Imports InovarDal
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Control
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Reporting
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarProfissionalDAL.DAL
Imports Relatorios.Alunos
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles.RGPD
Imports System.Web.ApplicationServices

''' <summary>
''' Report button whose instance fields carry the chosen options from the dialog callback to the
''' async worker and then to the delivery step; each ImprimeMapa call overwrites them.
''' </summary>
Public Class P004
    Inherits ButtonReport_Profissional
    Implements IAmReportButton, IHaveDadosSensiveis

    Public Sub New(ByVal nomeMenu As String)
        MyBase.New()

        Me.NomeOriginalBotao = "P004"
        ' The button label comes from EscolaService, given the menu name and the report code; the
        ' tooltip is fixed text.
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P004")
        Me.ButtonToolTip = "Relação de turma"

        ' A click runs the parameterless Print, so clicks always deliver with _send = True.
        MyBase.SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' send decides delivery in MostrarPDFGerado: True downloads the file directly, False publishes
    ''' an ImprimeRelatorio message on the bus.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Dim s = SessionHelper.GetFromSession()
        ' Users for whom E_INOVAR returns true get neither a report nor a message.
        If (s.User.E_INOVAR()) Then
            Return
        End If
        ' Either the single class (FK_Turma) or the multi-selection (Turmas) is enough; only when
        ' both are empty is the user warned.
        If (s.Report.FK_Turma = 0 AndAlso s.Report.Turmas.Count = 0) Then
            MyMsg.W("Não indicou a turma para imprimir", "Impressões")
            Return
        End If

        Dim JanelaEscolherDados As New JEscolherDadosP004
        Call JanelaEscolherDados.PopulateForm(True)
        ' The dialog calls ImprimeMapa with the user's options; nothing is generated until it
        ' does.
        JanelaEscolherDados.PodeImprimir = AddressOf ImprimeMapa

        JanelaEscolherDados.ShowDialog()
    End Sub

    ''' <summary>
    ''' Defaults to True, so delivery is a direct download unless Print(False) is called.
    ''' </summary>
    Private _send As Boolean = True


    Public Sub Print()
        Call Print(True)
    End Sub

#Region "Implementar IAmReportButton"

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property


    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value first gets a False entry so the dictionary has a key
            ' for each; then only the single class and the class selection are requested.
            Dim needs As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each need In [Enum].GetValues(GetType(ReportDataNeeded))
                needs(need) = False
            Next
            needs(ReportDataNeeded.Turma) = True
            needs(ReportDataNeeded.Turmas) = True
            Return needs
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.ProfissionalII}
        End Get
    End Property



#End Region

#Region "Implementar IHaveDadosSensiveis"

    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' These services are created once per button and reused for every class in a run.
    ''' </summary>
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private sTWeb As New InovarProfissionalDAL.DAL.TurmaWebService
    Dim _ImpAse As Boolean = False
    Dim _ImpNEE As Boolean = False
    Dim _ImpRepetente As Boolean = False
    Dim _ImpWord As Boolean = False
    Dim _ImpExcel As Boolean = False
    ''' <summary>
    ''' Export streams from GeraReport, one or two per class, in class order; MostrarPDFGerado
    ''' merges or zips them.
    ''' </summary>
    Dim _ListaPDF As New List(Of IO.Stream)
    ''' <summary>
    ''' Reference date passed to the data service for computing student ages.
    ''' </summary>
    Dim _DataParaIdade As Date = Nothing

    ''' <summary>
    ''' Dialog callback that copies everything the worker needs from the session and application
    ''' into fields, so the async run reads these values from fields rather than from the session.
    ''' </summary>
    Private Sub ImprimeMapa(ByVal EscAse As Boolean, ByVal ImpNEE As Boolean, ByVal ImpRepetente As Boolean, ByVal ImpWord As Boolean, ByVal DataParaIdade As Date, ByVal TodasTurmas As Boolean, ByVal ImpExcel As Boolean)
        Dim s = SessionHelper.GetFromSession()
        Dim a = ApplicationHelper.GetFromApplication()
        _DataParaIdade = DataParaIdade
        _ImpAse = EscAse
        _ImpNEE = ImpNEE
        _ImpRepetente = ImpRepetente
        _ImpWord = ImpWord
        _ImpExcel = ImpExcel

        _ConfigAnoCurricular123 = a.Config_profissional.AnoCurricular123
        _NumPautaTurmaProcesso = a.Config_profissional.NumPautaTurmaProcesso
        _OrdemPautaAlfabetica = a.Config_profissional.OrdenarPautaAlfabeticamente
        _AnoLetivo = s.AnoLectivoProfissional.AnoLectivoInteiro

        ' Logos and licensing texts are read once per run and reused for every class's report.
        _LogotiposRelatoriosDataTable = a.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = a.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = s.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = a.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = a.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = a.Config_profissional.MostraLicencaNosRelatorios

        _LogEnderecoIP = Me.GetCallerIP
        _IDUtilizadorPrograma = s.User.ID
        _NomeTipoUtilizadorPrograma = s.User.Nome
        _UtilizadorProgramaPKProfessor = s.User.IDProfessorInicioSessao

        ' Both lists are cleared so a second run from the same button does not repeat earlier
        ' classes or streams.
        _ListaTurmas.Clear()
        _ListaPDF.Clear()
        ' Precedence: TodasTurmas replaces the list with every class of _AnoLetivo; otherwise the
        ' multi-selection keys are used; otherwise the single FK_Turma.
        If (TodasTurmas) Then
            _ListaTurmas = sTWeb.GetPKTurmas(_AnoLetivo)
        ElseIf (s.Report.Turmas.Count > 0) Then ' Há varias turmas
            _ListaTurmas.AddRange(s.Report.Turmas.Select(Function(x) x.Key))
        Else
            _ListaTurmas.Add(s.Report.FK_Turma)
        End If

        ' AbreProgresso runs as the async task; MostrarPDFGerado runs after it to deliver the
        ' result.
        Me.StartAsyncTask(AddressOf AbreProgresso, AddressOf MostrarPDFGerado, 300, "", Nothing)
    End Sub

    Private _ConfigAnoCurricular123 As Boolean = False
    Private _NumPautaTurmaProcesso As Boolean = False
    Private _OrdemPautaAlfabetica As Boolean = False
    Private _AnoLetivo As Integer = 0
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False

    Private _LogEnderecoIP As String = ""
    Private _IDUtilizadorPrograma As Integer = 0  'PK do util, prof, enc, alu
    Private _NomeTipoUtilizadorPrograma As String = ""
    Private _UtilizadorProgramaPKProfessor As Integer = 0
    Private _ListaTurmas As New List(Of Integer)

    ''' <summary>
    ''' Non-empty after a failed run; MostrarPDFGerado then shows it instead of delivering anything.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
    ''' <summary>
    ''' An exception from any class stops the loop and keeps its full text. The finally block always
    ''' marks the task finished, so the completion step still runs, and any streams already built
    ''' are not delivered.
    ''' </summary>
    Private Sub AbreProgresso()
        _ErroBarraProgresso = ""
        Me.Cursor = Cursors.WaitCursor
        Try

            For I = 0 To _ListaTurmas.Count - 1
                PrepareRelatorio(_ListaTurmas(I))
            Next

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString

        Finally
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub
    ''' <summary>
    ''' Each subject is kept as "PK#short name" (a DBNull name becomes empty) together with its
    ''' curricular offer ID, at the same index in both lists.
    ''' </summary>
    Private Sub PrepareRelatorio(ByVal IDTurma As Integer)
        Dim Dt As New DataTable
        Dim Ds As New DataSet


        Dim ListaDisciplinas As New List(Of String)
        Dim ListaOfertas As New List(Of Integer)

        Dim NomeTurma = ServicoTurma.DaNomeDaTurma(IDTurma, _ConfigAnoCurricular123) 'Para o relatório
        Dim NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)  'Para o relatório

        Dim Disciplinas As DataTable = ServicoTurma.DaListaDisciplinasTurmaDataTable(IDTurma, 1)
        For Each row As DataRow In Disciplinas.Rows
            ListaDisciplinas.Add(CStr(row("PK_Disciplina")) & "#" & CStr(IIf(row("NomeAbreviado") Is DBNull.Value, "", row("NomeAbreviado"))))
            ListaOfertas.Add(row("PK_OfertaCurricular"))
        Next

        ' Contador keeps the full count because the lists are shortened below.
        Dim Contador = ListaOfertas.Count
        ' GeraReport labels 14 subject columns. With more than 14 offers, the first report gets
        ' offers 1–14 and the second the remainder with range 15..Contador. For example, 20 offers
        ' give 1–14, then 15–20 with six labelled columns and the rest blank.
        If (ListaOfertas.Count > 14) Then
            Dim Lo1 = ListaOfertas.GetRange(0, 14)
            Dim Ld1 = ListaDisciplinas.GetRange(0, 14)
            _ListaPDF.Add(GeraReport(IDTurma, NomeTurma, NomeCurso, Lo1, 1, 14, Ld1, _DataParaIdade))
            ListaDisciplinas.RemoveRange(0, 14)
            ListaOfertas.RemoveRange(0, 14)
            _ListaPDF.Add(GeraReport(IDTurma, NomeTurma, NomeCurso, ListaOfertas, 15, Contador, ListaDisciplinas, _DataParaIdade))
        Else
            ' With 14 or fewer offers the range is 1..14, and GeraReport gives the unused columns
            ' empty labels.
            _ListaPDF.Add(GeraReport(IDTurma, NomeTurma, NomeCurso, ListaOfertas, 1, 14, ListaDisciplinas, _DataParaIdade))
        End If

    End Sub

    ''' <summary>
    ''' Checks for an error first, then for no data, then delivers according to _send. Word takes
    ''' precedence over Excel; both are zipped with one entry per stream and the given extension,
    ''' while PDF streams are merged into one document.
    ''' </summary>
    Private Sub MostrarPDFGerado()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Return
        End If



        ' Each class adds at least one stream, so this is reached only when the class list was
        ' empty.
        If (_ListaPDF.Count = 0) Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Return
        End If
        If (_send) Then
            If (_ImpWord) Then
                SendFile(Zip.CompressStreamsToByteArray(_ListaPDF, ".doc"), "Relacao_Turma.zip", DownloadContentType.Binary)
            ElseIf (_ImpExcel) Then
                SendFile(Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"), "Relacao_Turma.zip", DownloadContentType.Binary)
            Else
                SendFile(Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "Relacao_Turma.pdf", DownloadContentType.Pdf)
            End If
        Else

            If (_ImpWord) Then
                Bus.Publish(New Msg.ImprimeRelatorio(SessionId, Zip.CompressStreamsToByteArray(_ListaPDF, ".doc"), "Relacao_Turma", ".zip", DownloadContentType.Binary))
            ElseIf (_ImpExcel) Then
                Bus.Publish(New Msg.ImprimeRelatorio(SessionId, Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"), "Relacao_Turma", ".zip", DownloadContentType.Binary))
            Else
                Bus.Publish(New Msg.ImprimeRelatorio(SessionId, Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "Relacao_Turma", ".pdf", DownloadContentType.Pdf))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fetches the rows for the given offer range, logs sensitive-data access, picks a template
    ''' from the three options, fills data sources and formula fields, and exports to a stream in
    ''' the chosen format.
    ''' </summary>
    Private Function GeraReport(ByVal IDTurma As Integer, ByVal NomeTurma As String, ByVal NomeCurso As String, ByVal ListaOfertas As List(Of Integer), ByVal InicioOferta As Integer, ByVal FimOferta As Integer, ByVal ListaDisciplinas As List(Of String), ByVal DataParaIdade As Date) As IO.Stream
        Dim fileStreamP As IO.Stream = Nothing




        '**** DATATABLE PARA A TABELA PRINCIPAL ***************************************************************************************************
        Dim MainDt = ServicoImpressoes.ImprimirRelacaodeTurma(IDTurma, ListaOfertas, InicioOferta, FimOferta, _NumPautaTurmaProcesso, _OrdemPautaAlfabetica, DataParaIdade)
        ' Logging happens only when there are rows; student IDs are de-duplicated by FKAluno
        ' first.
        If MainDt.Rows.Count > 0 Then
            Dim ListaIDAlunos = MainDt.Distinct("FKAluno").ToList()
            Call SaveRGPD(ListaIDAlunos)
        End If
        '******************************************************************************************************************************************


        Dim ImpNada As Boolean = True




        Dim MainReport As ReportDocument
        ' Combinations are tested before single options so that, for example, ASE plus NEE picks
        ' P04e rather than stopping at P04b. All three options pick P04i, and none picks P04.
        If ImpNada = (_ImpAse And _ImpNEE And _ImpRepetente) Then
            'Se estiver tudo assinalado
            MainReport = New P04i_Relacao_Turma_Prof()
        ElseIf ImpNada = (_ImpNEE And _ImpRepetente) Then
            MainReport = New P04h_Relacao_Turma_Prof()
        ElseIf ImpNada = (_ImpAse And _ImpRepetente) Then
            MainReport = New P04g_Relacao_Turma_Prof()
        ElseIf ImpNada = (_ImpAse And _ImpNEE) Then
            MainReport = New P04e_Relacao_Turma_Prof()
        ElseIf ImpNada = _ImpAse Then
            MainReport = New P04b_Relacao_Turma_Prof()
        ElseIf ImpNada = _ImpNEE Then
            MainReport = New P04c_Relacao_Turma_Prof()
        ElseIf ImpNada = _ImpRepetente Then
            MainReport = New P04f_Relacao_Turma_Prof()
        Else
            'Se não tem nada
            MainReport = New P04_Relacao_Turma_Prof()
        End If

        ' The report document is disposed at the end of this block; only the exported stream
        ' leaves the function.
        Using MainReport

            'DataTable Principal populado no inicio da função
            MainReport.Database.Tables(0).SetDataSource(MainDt)

            'DataTable Logotipos - o mesmo para todos os subreports
            MainReport.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

            MainReport.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

            ' Text values pass through FazTexto and are wrapped in single quotes so the formula is
            ' a string literal.
            MainReport.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
            MainReport.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            MainReport.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"

            MainReport.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
            MainReport.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"

            'Disciplinas
            For I = 1 To 14 'Colocando as disciplinas por defeito vazias
                ' Labels come from the part after "#" in each entry; with 6 subjects, for example,
                ' Disc7..Disc14 are set to an empty literal.
                If I <= ListaDisciplinas.Count Then
                    Dim Linha = Split(ListaDisciplinas(I - 1), "#")
                    MainReport.DataDefinition.FormulaFields("Disc" & I).Text = "'" & UtilsProfissional.FazTexto(Linha(1)) & "'"
                Else
                    MainReport.DataDefinition.FormulaFields("Disc" & I).Text = "''"
                End If
            Next

            MainReport.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P004'"
            MainReport.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
            MainReport.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
            ' Concatenating a Boolean with "" gives the formula text "True" or "False".
            MainReport.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""

            ' Same precedence as delivery: Word, then Excel, then PDF.
            If _ImpWord Then
                fileStreamP = MainReport.ExportToStream(ExportFormatType.WordForWindows)
            ElseIf _ImpExcel Then
                fileStreamP = MainReport.ExportToStream(ExportFormatType.Excel)
            Else
                fileStreamP = MainReport.ExportToStream(ExportFormatType.PortableDocFormat)
            End If

        End Using

        Return fileStreamP
    End Function

    ''' <summary>
    ''' Only the ASE and NEE columns are treated as sensitive here; with neither ticked nothing is
    ''' logged. One log entry per call covers every given student and lists the categories shown.
    ''' </summary>
    Private Sub SaveRGPD(ByVal LFKAlunos As List(Of Integer))

        If (Not _ImpAse AndAlso Not _ImpNEE) Then
            Return
        End If

        Dim list As New List(Of String)
        If (_ImpAse) Then
            list.Add("Escalão ASE")
        End If
        If (_ImpNEE) Then
            list.Add("NEE")
        End If

        Dim ip = GetCallerIP()
        Dim entidadesAlunos = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim logs As New List(Of RGPD_Log)
        ' The report name recorded in the log is the button label and tooltip joined by "-".
        Dim report As String = NomeReduzidoRelatorio & "-" & NomeExtensoRelatorio
        logs.Add(RGPD_Helper.BuildLog(ip, report, entidadesAlunos, list, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession().User)))
        If (logs.Any()) Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(logs)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Unlike GeraReport, this requests all offers in one range (1..Count) with no 14-column split.
    ''' It computes ages on day 15 of month 9 of AnoLetivoInteiro.
    ''' </summary>
    Public Shared Function GetDados(ByVal PkTurma As Integer, ByVal TodasAsDisciplinas As Boolean, ByVal AnoLetivoInteiro As Integer, ByVal TextoAnoLetivo As String, ByVal NumPautaTurmaProcesso As Boolean, ByVal OrdenarPautaAlfabeticamente As Boolean, ByVal NomeTurma As String, ByVal nomeEscola As String) As Dados


        Dim sT As New InovarProfissionalDAL.DAL.TurmaService


        Dim sI As New InovarProfissionalDAL.DAL.ImpressoesService

        Dim ListaOfertas As New List(Of Integer)
        Dim ListaNomeDisciplinas As New List(Of String)

        ' Offer IDs fall back to 0 through row.Try.
        Dim DTDisciplinas = sT.DaListaDisciplinasTurmaDataTable(PkTurma, 1)
        For Each row As DataRow In DTDisciplinas.Rows
            ListaNomeDisciplinas.Add(row.Try("NomeAbreviado"))
            ListaOfertas.Add(row.Try("PK_OfertaCurricular", 0))
        Next

        Dim ListaAlunos As DataTable = sI.DaListaAlunosTurma(PkTurma)

        Dim DtRet As DataTable = sI.ImprimirRelacaodeTurma(PkTurma, ListaOfertas, 1, ListaOfertas.Count, NumPautaTurmaProcesso, OrdenarPautaAlfabeticamente, New Date(AnoLetivoInteiro, 9, 15))

        'Nome do Director de Turma
        Dim NomeDT = (New InovarProfissionalDAL.DAL.TurmaWebService).DaNomeDirectorTurmaTurma(PkTurma, False)


        Dim NumAno As Integer = sT.DaAnoDaTurmas(PkTurma)
        Dim Ano = ""
        ' Curricular year label from the class year code: 14, 15 and 16 map to "1(10)", "2(11)"
        ' and "3(12)"; any other value leaves Ano empty.
        Select Case NumAno
            Case 14 : Ano = "1(10)"
            Case 15 : Ano = "2(11)"
            Case 16 : Ano = "3(12)"
        End Select

        'Parametros
        Dim Construtor = New Global.Relatorios.Alunos.EB030.Construtor With {.IDRelatorio = "", .Escola = nomeEscola, .DT = NomeDT, .AnoLetivo = TextoAnoLetivo,
        .Ano = Ano, .Turma = NomeTurma, .CicloEnsino = "Ensino Profissional", .TituloDocente = "Director de turma", .EscondeRepetente = True}

        Dim ListaAlunosPrintDtRet As New List(Of Global.Relatorios.Alunos.EB030.Formula)

        For Each row As DataRow In DtRet.Rows
            Dim ALunoPrint As New Global.Relatorios.Alunos.EB030.Formula

            ' Only the columns Disc1..Disc14 are read from each row, each into the matching
            ' Formula field.
            ALunoPrint.Num_Matric = row.Try("NumOrdem", 0)
            ALunoPrint.Nome = row.Try("Nome")
            ALunoPrint.Idade = row.Try("Idade", 0).ToString
            ALunoPrint.Disc1 = row.Try("Disc1")
            ALunoPrint.Disc2 = row.Try("Disc2")
            ALunoPrint.Disc3 = row.Try("Disc3")
            ALunoPrint.Disc4 = row.Try("Disc4")
            ALunoPrint.Disc5 = row.Try("Disc5")
            ALunoPrint.Disc6 = row.Try("Disc6")
            ALunoPrint.Disc7 = row.Try("Disc7")
            ALunoPrint.Disc8 = row.Try("Disc8")
            ALunoPrint.Disc9 = row.Try("Disc9")
            ALunoPrint.Disc10 = row.Try("Disc10")
            ALunoPrint.Disc11 = row.Try("Disc11")
            ALunoPrint.Disc12 = row.Try("Disc12")
            ALunoPrint.Disc13 = row.Try("Disc13")
            ALunoPrint.Disc14 = row.Try("Disc14")
            ' The Matriculado fields mirror the Disc values of the same student.
            ALunoPrint.Matriculado1 = ALunoPrint.Disc1
            ALunoPrint.Matriculado2 = ALunoPrint.Disc2
            ALunoPrint.Matriculado3 = ALunoPrint.Disc3
            ALunoPrint.Matriculado4 = ALunoPrint.Disc4
            ALunoPrint.Matriculado5 = ALunoPrint.Disc5
            ALunoPrint.Matriculado6 = ALunoPrint.Disc6
            ALunoPrint.Matriculado7 = ALunoPrint.Disc7
            ALunoPrint.Matriculado8 = ALunoPrint.Disc8
            ALunoPrint.Matriculado9 = ALunoPrint.Disc9
            ALunoPrint.Matriculado10 = ALunoPrint.Disc10
            ALunoPrint.Matriculado11 = ALunoPrint.Disc11
            ALunoPrint.Matriculado12 = ALunoPrint.Disc12
            ALunoPrint.Matriculado13 = ALunoPrint.Disc13
            ALunoPrint.Matriculado14 = ALunoPrint.Disc14
            ALunoPrint.Num_Proc = row.Try("NumProcesso", 0).ToString

            ListaAlunosPrintDtRet.Add(ALunoPrint)
        Next

        'Média das idades, mostrada em todos os alunos
        Dim Idadeeeeee = Math.Round(ListaAlunosPrintDtRet.Select(Function(x) Utils.CInteger(x.Idade)).DefaultIfEmpty.Average, 1)

        ' The same average is written to every student's MostraIdade.
        ListaAlunosPrintDtRet.ForEach(Sub(x) x.MostraIdade = Idadeeeeee.ToString)

        'Até Aqui os dados são para a primeria parte do document, agora os dados para o preenchimento dfas colunas
        Return New Dados With {.Construtor = Construtor,
                             .DadosReport = ListaAlunosPrintDtRet,
                              .Disciplinas = ListaNomeDisciplinas}
    End Function

    ''' <summary>
    ''' Result bundle: header parameters, one Formula per student row, and subject short names in
    ''' offer order.
    ''' </summary>
    Public Class Dados
        Public Property Construtor As Global.Relatorios.Alunos.EB030.Construtor
        Public Property DadosReport As List(Of Global.Relatorios.Alunos.EB030.Formula)
        Public Property Disciplinas As List(Of String)
    End Class

    ''' <summary>
    ''' Maps the names to keys Disc1..DiscN in order and puts "ASE" (or empty text) in the next
    ''' slot. For example, three names give Disc1..Disc3 plus Disc4 = "ASE". UtilService then fills
    ''' a NomeDisciplina from the dictionary.
    ''' </summary>
    Public Shared Function GetColumnNames(ByVal data As List(Of String), ByVal ase As Boolean) As Global.Relatorios.Alunos.EB030.NomeDisciplina
        Dim dict As New Dictionary(Of String, Object)
        For I = 1 To data.Count
            Dim d = data(I - 1)
            dict("Disc{0}".FormatWith(I)) = d
        Next
        dict("Disc{0}".FormatWith(data.Count + 1)) = If(ase, "ASE", "")

        Dim s = New InovarServices.GLOBAL_.UtilService
        Dim disciplinas As New Global.Relatorios.Alunos.EB030.NomeDisciplina
        Call s.SetValuesOfDictionaryTo(dict, disciplinas)

        Return disciplinas
    End Function


End Class
