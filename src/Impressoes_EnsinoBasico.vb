' Defines report buttons for class council meeting minutes (EB111 and EB111b) and for the course
' training contract (EB112). For EB111 and EB111b, a click runs the parameterless Print, which
' checks the selection held in shared reporting state and opens an options dialog. The dialog's
' callback, PrePrint, stores the chosen format and extension in fields and then calls the report
' service. The resulting bytes are kept in _pdf and are either sent to the user or published on
' the bus, depending on _send. EB111 also exposes shared helpers that build one page per minutes
' record of a class. EB112 adds one contract page per student and then writes an RGPD access log
' for the identity and address fields it printed.
#Region "Imports"

Imports Gizmox.WebGUI.Forms
Imports InovarConstants.EnsinoBasico
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALSECRET
Imports InovarMais.Core
Imports InovarMais.Reporting
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Reporting.Extensions
Imports i9.Services
Imports i9.Services.Reports
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.GLOBAL_
Imports InovarServices.GLOBAL_.ActividadesExtraService
Imports InovarServices.GLOBAL_.AlertasService
Imports InovarServices.GLOBAL_.ProcessosService
Imports InovarServices.GLOBAL_.SalasService
Imports InovarServices.RH_.FuncionarioService
Imports Relatorios.Alunos
Imports SubSonic
Imports Telerik.Reporting

#End Region

#Region "EB111 - Actas de Reunião do conselho de turma"

''' <summary>
''' Minutes button driven by ReportingHelper.PK_EquipaPedagogicaActa, which must be set before the
''' button is clicked; it uses none of the session selections listed in NeededData.
''' </summary>
Public Class EB111
    Inherits ButtonReport
    Implements IAmReportButton

    ''' <summary>
    ''' Starts True, so a plain click downloads the file; Print(send) overwrites it, and that value
    ''' stays in effect for later clicks of the same instance.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Bytes of the last generated file, returned by PDF; Nothing until a print has completed.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Filled by PrePrint from the dialog's choices and read by the Print overload when naming and
    ''' sending the file, so they must be set before that overload runs.
    ''' </summary>
    Private _tipo As DownloadContentType
    Private _extensao As String

    Public Sub New()
        ' The displayed text is derived from the type name and the code "EB111";
        ' NomeReduzidoRelatorio passes this ButtonText through the same helper again.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB111")
        Me.ButtonToolTip = "Ata de reunião de conselho de turma"
        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Interface entry point for callers that want the bytes published instead of downloaded; it
    ''' follows the same dialog path as a click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Empty array: this button declares no teaching levels.
            Return {}
        End Get
    End Property

    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData

        Get
            ' Every ReportDataNeeded value is mapped to False, so callers see that no student,
            ' class or other selection is required.
            Dim tmp As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each rpt As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                tmp(rpt) = False
            Next
            Return tmp
        End Get

    End Property


    Private Sub Print()
        ' A key of 0 means no convocation is selected; the user is warned and no dialog opens.
        If ReportingHelper.PK_EquipaPedagogicaActa = 0 Then
            MyMsg.W("Não selecionou a convocatória.")
            Return
        End If
        ' Generation happens only when the dialog invokes PrePrint after the user confirms. The
        ' dialog receives the class IDs linked to the selected team, and the negation of
        ' EquipaPedagogicaActaCanUseWork as its second argument.
        Dim wi As New JEscolhe_SeparaActaReuniao With {.SelecionouOpcoes = AddressOf PrePrint}
        Dim tmp = Impressao.EB111.GetIdsTurmasEquipaPedagogica(ReportingHelper.PK_EquipaPedagogicaActa)
        wi.PopulateForm(tmp, Not ReportingHelper.EquipaPedagogicaActaCanUseWork, True, True, Nothing)
        wi.ShowDialog()
    End Sub

    ''' <summary>
    ''' Stores tipo and extensao in fields before printing because the Print overload reads them
    ''' from there rather than taking them as parameters; the wait cursor covers the generation.
    ''' </summary>
    Private Sub PrePrint(ByVal folhaSeparada As Boolean, comrodape As Boolean, ByVal tipo As DownloadContentType, extensao As String, ByVal lPKOfertaCurricular As List(Of Integer), comAnexos As Boolean, comDataImpressao As Boolean, logosUsamConfigGeral As Boolean, nomeReduzido As Boolean)
        Me.Cursor = Cursors.WaitCursor
        _tipo = tipo
        _extensao = extensao
        Print(ReportingHelper.PK_EquipaPedagogicaActa, folhaSeparada, comrodape, lPKOfertaCurricular, comAnexos, comDataImpressao, logosUsamConfigGeral, nomeReduzido)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Delegates the whole document to the EB111 report service; the final argument False is the
    ''' only difference from EB111b, which passes True. The year passed comes from the current
    ''' session.
    ''' </summary>
    Private Sub Print(pkEquipa As Integer, folhaSeparada As Boolean, comrodape As Boolean, lPKOfertaCurricular As List(Of Integer), comAnexos As Boolean, comDataImpressao As Boolean, ByVal logosUsamConfigGeral As Boolean, nomeReduzido As Boolean)
        Dim anoLectivoResumido = SessionHelper.GetFromSession().AnoLectivo.Inteiro
        Dim entity As FileModel
        entity = i9.Services.Reports.Reports.EB111.Print(pkEquipa, folhaSeparada, comrodape, lPKOfertaCurricular, comAnexos, comDataImpressao, logosUsamConfigGeral, nomeReduzido, _tipo, NomeReduzidoRelatorio, anoLectivoResumido, False)
        _pdf = entity.File
        ' When sending, the download name is NomeReduzidoRelatorio followed by _extensao;
        ' otherwise a message carrying the session id, the bytes, the name and the extension is
        ' published for another handler.
        If _send Then
            SendFile(_pdf, NomeReduzidoRelatorio & _extensao, _tipo)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, _extensao, _tipo))
        End If
    End Sub

#Region "EB111e final em profissionais"

    ''' <summary>
    ''' Builds a ReportBook with one page per minutes record of dados.PkTurma. IDs that load as a
    ''' new entity are skipped, so the result can be an empty book.
    ''' </summary>
    Public Shared Function GetAllAtasDaTurma(dados As EB205.DadosImpressaoEB205, titulo As String) As ReportBook
        Dim pkTurma = dados.PkTurma
        Dim rb As New ReportBook
        Dim lIDsEquipaPedagogica = Impressao.EB111.GetIdsEquipaPedagogicaAtasTurma(pkTurma)
        For Each pkEquipaPedagogica In lIDsEquipaPedagogica
            Dim dne As New EquipaPedagogicaActa(pkEquipaPedagogica)
            If Not dne.IsNew Then
                Dim oService As New InovarServices.GLOBAL_.UtilService
                Dim ProfessorService As New ProfessorServiceNovoLayout
                Dim TurmaService As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
                Dim oImpressoesService As New ImpressoesService
                ' A missing minutes number becomes an empty string, so the report never receives
                ' Nothing here.
                Dim nAta As String = If(dne.NumeroAta Is Nothing, "", dne.NumeroAta)
                ' The descriptions of the attached files, one per line, go to the subreport
                ' constructor. GetDados below receives dne.Acta as its assuntosTratados instead.
                Dim IDsFicheiros = Impressao.EB111.GetIdsFicheirosEquipaPedActas(dne.Pk_EquipaPedagogicaActas)
                Dim assuntosTratados As String = ""

                If IDsFicheiros IsNot Nothing AndAlso IDsFicheiros.Any Then
                    Dim lDescricao = Impressao.EB111.GetDescricaoFicheirosAta(IDsFicheiros)
                    assuntosTratados = String.Join(vbNewLine, lDescricao)
                End If

                ' The room is appended only when Fk_Sala has a positive value and resolves to a
                ' non-blank name. For example, with a time text T and room R the result is "T, na
                ' sala R"; with an empty time it becomes " na sala R".
                Dim horaAta = Helper.GetHoraEMinutosPorExtenso(dne.Hora)

                If dne.Fk_SalaHasValue AndAlso dne.Fk_Sala > 0 Then
                    ' The room lookup falls back to an empty string when the id is not in the
                    ' returned map, which skips the append below.
                    Dim nomeSala = GLOBAL_.SalasService.HashSalasSimples({dne.Fk_Sala}).Try(dne.Fk_Sala, "")
                    If Not String.IsNullOrWhiteSpace(nomeSala) Then
                        horaAta &= If(horaAta = "", "", ",") & " na sala " & nomeSala
                    End If
                End If

                ' The period is the Item3 text of the first LPeriodos entry whose Item1..Item2
                ' range contains the meeting date; it stays empty when no range matches.
                Dim p = dados.LPeriodos.FirstOrDefault(Function(x) dne.Data.IsBetween(x.Item1, x.Item2))
                Dim periodo As String = ""
                If p IsNot Nothing Then
                    periodo = p.Item3
                End If

                ' The subreport gets the header values now; its data arrives through SetToReport
                ' after GetDados has built the formula.
                Dim myreport = New Subreport_EB111_111b(dados.dadosEB205, dados.IsProfissional, titulo, periodo, nAta, assuntosTratados)

                ' Every offer ID returned for the class is passed, so the member list is not
                ' filtered by a user choice as it is in the button flow.
                Dim lpk = TurmaService.DaDisciplinasDaTurmasMostraOuNao(dados.PkTurma).Select(Function(x) x.IDOferta).ToList()

                ' A single-class list is used and emDuasPaginas is fixed to False. The day and
                ' year are spelled out by PorExtenso2, and the president and secretary IDs are
                ' resolved to professor names.
                Dim formula = GetDados(pkEquipaPedagogica:=dne.Pk_EquipaPedagogicaActas, lPKOfertaCurricular:=lpk,
                                           turmas:={dados.PkTurma}.ToList,
                                           nomeEscola:=dados.NomeEscola,
                                           anoLetivo:=dados.AnoLetivoTexto,
                                           nAta:=nAta,
                                           periodo:=periodo,
                                           presidenteEscola:=ProfessorService.DaNomeProfessor(dne.Fk_Presidente),
                                           cargoDireccao:=dados.CargoDirecao,
                                           diaDoMes:=oService.PorExtenso2(dne.Data.Day),
                                           mes:=oService.DaNomeMes(dne.Data.Month, False),
                                           ano:=oService.PorExtenso2(dne.Data.Year),
                                           emDuasPaginas:=False,
                                           horaAta:=horaAta,
                                           secretario:=ProfessorService.DaNomeProfessor(dne.Fk_Secretario),
                                           assuntosTratados:=dne.Acta)

                myreport.SetToReport(formula)
                rb.AddPage(myreport)
            End If
        Next
        Return rb
    End Function

#End Region

    ''' <summary>
    ''' Shared so that other reports can reuse it without a button instance. It combines the
    ''' caller's text values with the class and course names, the agenda items from ImprimeMapa109
    ''' and the council members from ImprimirMapa111, all fetched for pkEquipaPedagogica.
    ''' </summary>
    Public Shared Function GetDados(pkEquipaPedagogica As Integer, lPKOfertaCurricular As List(Of Integer), turmas As List(Of Integer),
                                nomeEscola As String, anoLetivo As String,
                                nAta As String, periodo As String,
                                presidenteEscola As String, cargoDireccao As String, diaDoMes As String,
                                mes As String, ano As String, emDuasPaginas As Boolean, horaAta As String,
                                secretario As String, assuntosTratados As String) As Relatorios.Alunos.EB111_111b.Formula

        Dim ImpressoesService As New ImpressoesService
        Dim nomeTurmaECursos = Impressao.EB111.DaNomeTurmasECursos(turmas)
        Dim NomeTurma = nomeTurmaECursos.Item1
        Dim NomeCurso = nomeTurmaECursos.Item2

        Dim odt = ImpressoesService.ImprimeMapa109(pkEquipaPedagogica)
        ' The returned tables are converted with ToTypedList into the formula's own item types for
        ' the agenda and member lists.
        Dim ListaOT As List(Of EB111_111b.Formula.OrdemTrabalho) = odt.ToTypedList(Of EB111_111b.Formula.OrdemTrabalho)()

        Dim dt = ImpressoesService.ImprimirMapa111(pkEquipaPedagogica, turmas, lPKOfertaCurricular, False)
        Dim ListaMembrosConselhoTurma As List(Of EB111_111b.Formula.MembroCT) = dt.ToTypedList(Of EB111_111b.Formula.MembroCT)()

        Dim formula As New Relatorios.Alunos.EB111_111b.Formula
        formula.NomeEscola = nomeEscola
        formula.AnoLetivo = anoLetivo
        formula.Periodo = periodo
        ' Class names are joined on one line and course names one per line. For example, classes
        ' {"A","B"} give "A, B", and two courses print on two lines.
        formula.Turma = String.Join(", ", NomeTurma)
        formula.NAta = nAta
        formula.NomeCurso = String.Join(Global.Microsoft.VisualBasic.vbCrLf, NomeCurso)
        formula.PresidenteEscola = presidenteEscola
        formula.CargoDireccao = cargoDireccao
        ' Day and year are lowercased here, so callers may pass capitalised spelled-out numbers;
        ' the month is used as given.
        formula.DiadoMes = diaDoMes.ToLower()
        formula.Mes = mes
        formula.Ano = ano.ToLower()
        formula.EmduasPaginas = emDuasPaginas
        formula.HoraAta = horaAta
        formula.Secretario = secretario
        formula.AssuntosTratados = assuntosTratados
        formula.ListaOT = ListaOT
        formula.ListaMembrosConselhoTurma = ListaMembrosConselhoTurma
        Return formula

    End Function

End Class

#End Region

#Region "Actas de Reunião do conselho de turma com função de geração numa só folha. Se a acta tiver mais do que uma folha, os conteúdos da última folha devem ser apresentados ao lado dos conteúdos da penúltima folha, não podendo o subreport ultrapassar um tamanho de 'A4'."
''' <summary>
''' Same flow as EB111: the same guard, the same dialog and the same service. It differs only in its
''' button code and in passing True as the last argument to the report service.
''' </summary>
Public Class EB111b
    Inherits ButtonReport
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private _tipo As DownloadContentType
    Private _extensao As String

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB111b")
        Me.ButtonToolTip = "Ata de reunião de conselho de turma"
        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData

        Get
            Dim tmp As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each rpt As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                tmp(rpt) = False
            Next
            Return tmp
        End Get

    End Property


    Private Sub Print()
        If ReportingHelper.PK_EquipaPedagogicaActa = 0 Then
            MyMsg.W("Não selecionou a convocatória.")
            Return
        End If
        Dim wi As New JEscolhe_SeparaActaReuniao With {.SelecionouOpcoes = AddressOf PrePrint}
        Dim tmp = Impressao.EB111.GetIdsTurmasEquipaPedagogica(ReportingHelper.PK_EquipaPedagogicaActa)
        wi.PopulateForm(tmp, Not ReportingHelper.EquipaPedagogicaActaCanUseWork, True, True, Nothing)
        wi.ShowDialog()
    End Sub

    Private Sub PrePrint(ByVal folhaSeparada As Boolean, comrodape As Boolean, ByVal tipo As DownloadContentType, extensao As String, ByVal lPKOfertaCurricular As List(Of Integer), comAnexo As Boolean, comDataImpressao As Boolean, logosUsamConfigGeral As Boolean, nomeReduzido As Boolean)
        Me.Cursor = Cursors.WaitCursor
        _tipo = tipo
        _extensao = extensao
        Print(ReportingHelper.PK_EquipaPedagogicaActa, folhaSeparada, comrodape, lPKOfertaCurricular, comAnexo, comDataImpressao, logosUsamConfigGeral, nomeReduzido)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Print(pkEquipa As Integer, folhaSeparada As Boolean, comrodape As Boolean, lPKOfertaCurricular As List(Of Integer), comAnexo As Boolean, comDataImpressao As Boolean, logosUsamConfigGeral As Boolean, nomeReduzido As Boolean)
        Dim anoLectivoResumido = SessionHelper.GetFromSession().AnoLectivo.Inteiro
        Dim entity As FileModel
        ' True selects the variant of the EB111 service used by this button; everything else
        ' matches EB111.Print.
        entity = i9.Services.Reports.Reports.EB111.Print(pkEquipa, folhaSeparada, comrodape, lPKOfertaCurricular, comAnexo, comDataImpressao, logosUsamConfigGeral, nomeReduzido, _tipo, NomeReduzidoRelatorio, anoLectivoResumido, True)
        _pdf = entity.File
        If _send Then
            SendFile(_pdf, NomeReduzidoRelatorio & _extensao, _tipo)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, _extensao, _tipo))
        End If
    End Sub

End Class

#End Region

#Region "EB112 - Contrato de Formação (geral do curso, sem empresa)"

''' <summary>
''' Contract button that adds one page per student to a shared document. It records which students
''' were printed so the access to sensitive fields can be logged once per run.
''' </summary>
Public Class EB112
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Caller identity, IP and view name are captured in Print before the options open, and used
    ''' later by SaveRGPDLog once all pages exist.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Reset in every Print, so the log only lists students printed in the current run.
    ''' </summary>
    Private _idsAlunos As List(Of Integer)
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB112")
        Me.ButtonToolTip = "Contrato de Formação (geral do curso, sem empresa)"
        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Offered only for the three course types listed here.
            Return {CursoTipo.CURSOS_CTeSP, CursoTipo.CURSOS_VOC, CursoTipo.PROF}
        End Get
    End Property

    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim tmp As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each rpt As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                tmp(rpt) = False
            Next
            ' Student and class are the only selections this report declares as required.
            tmp(ReportDataNeeded.Aluno) = True
            tmp(ReportDataNeeded.Turma) = True
            Return tmp
        End Get
    End Property


    Private Sub Print()
        Dim sess As SessionHelper = SessionHelper.GetFromSession()
        ' Both a student and a class must be selected, even when the user later chooses to print
        ' the whole class.
        If sess.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If
        If sess.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        _idsAlunos = New List(Of Integer)
        ' Opens the options for PDF, DOC or Excel output plus the all-students choice; Imprime
        ' runs with the user's choices.
        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.TodosAlunos)
    End Sub

    Private Sub Imprime(data As PrePrintDTO)

        Dim sess As SessionHelper = SessionHelper.GetFromSession()
        ' In all-students mode, the class's students are printed in name order, each adding its
        ' own page; otherwise only the selected student is printed.
        If data.TodosAlunos Then
            For Each al In (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaListaAlunosTurma(sess.Report.FK_Turma, False) _
               .OrderBy(Function(x) x.NomeAluno))
                Imprime(al.PK_Aluno, sess.AnoLectivo.Inteiro, data)
            Next
        Else
            Imprime(sess.Report.FK_Aluno, sess.AnoLectivo.Inteiro, data)
        End If

        ' The log is written before publishing. PublishWithFileName returns the document built
        ' from the pages added so far, which is kept in _pdf.
        SaveRGPDLog(_idsAlunos)
        _pdf = PublishWithFileName(_send, data, NomeReduzidoRelatorio)
    End Sub


    ''' <summary>
    ''' Builds one contract page for a student in the given year. Without an enrolment, pkturma and
    ''' pkmatricula stay 0 and the clause lookup runs with 0.
    ''' </summary>
    Private Sub Imprime(pkaluno As Integer, anoLectivo As Integer, data As PrePrintDTO)
        Dim operations As New InovarServices.EnsinoBasico.MatriculasNovoLayoutService
        Dim dadosMat = operations.DaMatriculaETurma(pkaluno, anoLectivo, False)
        Dim pkturma As Integer = 0
        Dim pkmatricula As Integer = 0
        Dim oUtilService As New InovarServices.GLOBAL_.UtilService
        ' Used when there is no enrolment or DataInicioContrato is not a date, so the contract
        ' then shows day one, January, of 1900 spelled out. A start of 15 September would give the
        ' words for 15 and the name of month 9.
        Dim dataInicioContrato As Date = New Date(1900, 1, 1)
        If dadosMat IsNot Nothing Then
            If IsDate(dadosMat.DataInicioContrato) Then dataInicioContrato = Utils.CData(dadosMat.DataInicioContrato)
            pkturma = dadosMat.Pk_Turma
            pkmatricula = dadosMat.Pk_Matricula
        End If
        Dim al As New DALIDENT.IdentAluno(pkaluno)
        ' With no clause rows the student is skipped. The warning appears only in single-student
        ' mode, so a class run skips silently, and the student is not added to the log list.
        Using dt = New ImpressoesService().ImprimirMapa112(pkmatricula)
            If Not dt.HasRows() Then
                If Not data.TodosAlunos Then
                    MyMsg.W("Não estão definidas as cláusulas do contrato do curso (Área Administrativa » Cursos » botão Contrato) pelo que não pode gerar-se o documento.")
                End If
                Return
            End If
            ' The course label defaults to the first text; the PROF check runs last, so it wins
            ' when both flags are true.
            Dim ocursos = (New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(pkturma))
            Dim curso As String = "Cursos De Educação e Formação"
            If ocursos(CursoTipo.CURSOS_VOC) Then curso = "Cursos Vocacionais"
            If ocursos(CursoTipo.PROF) Then curso = "Cursos Científico-Tecnológicos"

            Dim ohelper = ApplicationHelper.GetFromApplication
            Dim clausulas = dt.ToTypedList(Of Relatorios.Alunos.EB112.Formula.Clausula)
            Using myreport = New Relatorios.Alunos.EB112.Relatorio
                ' Address and identity number come from the student record; these are the two
                ' fields named in the RGPD log. TipoIdent is always left empty.
                Dim formula As New Relatorios.Alunos.EB112.Formula With {
                .Ano = oUtilService.PorExtenso2(dataInicioContrato.Year).ToLower(),
                .CargoDireccao = ohelper.Escola.TipoOrgaoGestao,
                .Curso = curso,
                .Dia = oUtilService.PorExtenso2(dataInicioContrato.Day).ToLower(),
                .IDRelatorio = NomeReduzidoRelatorio,
                .Mes = oUtilService.DaNomeMes(dataInicioContrato.Month, False),
                .Morada = al.Residencia,
                .NIdentificacao = al.OutroDocIdent,
                .NomeAluno = al.Nome,
                .NomeEscola = ohelper.Escola.NomeImpressao,
                .NomePresCE = ohelper.Escola.NomeOrgaoGestao,
                .TipoIdent = "",
                .Clausulas = clausulas}

                myreport.SetToReport(formula)
                ' Pages accumulate in the button across the loop over students and are turned into
                ' one file by PublishWithFileName.
                AddPage(myreport, data.Formato, False)
            End Using
        End Using
        ' Reached only after a page was added, so the log lists just the students whose contract
        ' was actually generated.
        _idsAlunos.Add(al.Pk_IdentAluno)
    End Sub

    ''' <summary>
    ''' Returns a field map where only the school name, the management body type and the body's name
    ''' are filled; every other key holds an empty string.
    ''' </summary>
    Private Function GetDefaultData() As Dictionary(Of String, String)
        Dim dict As New Dictionary(Of String, String)
        dict("Dia") = ""
        dict("Mes") = ""
        dict("Ano") = ""
        dict("NomeEscola") = ApplicationHelper.GetFromApplication.Escola.NomeImpressao
        dict("CargoDireccao") = ApplicationHelper.GetFromApplication.Escola.TipoOrgaoGestao
        dict("NomePresCE") = ApplicationHelper.GetFromApplication.Escola.NomeOrgaoGestao
        dict("NomeAluno") = ""
        dict("MoradaAluno") = ""
        dict("TipoIdentificacao") = ""
        dict("NumeroIdentificacao") = ""
        Return dict
    End Function

    ''' <summary>
    ''' Does nothing when no student was printed. Duplicate IDs are removed before the entities are
    ''' resolved, and the log names "Doc. Ident" and "Morada" as the fields accessed.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        If idsAlunos.HasItems Then
            Dim campos = {"Doc. Ident", "Morada"}.ToList
            Dim log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct().ToList), campos, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub

End Class

#End Region
