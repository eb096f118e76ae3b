' Builds the individual school record report for students of a professional-education class and
' hands back the generated file. Print reads the session and takes one of two paths: from the
' reports menu it opens PrePrint, and otherwise it opens a student-selection dialog. Each path
' calls its own Imprime overload, which copies the settings into fields through SetDadosImpressao
' and starts an asynchronous task running the matching GeraMapa. GeraMapa writes a personal-data
' access log through SaveRGPD, builds one ReportBook per student and adds its pages.
' MostraResultados then shows the captured error or publishes the file. SetDadosImpressao must run
' before StartAsyncTask, because the task reads only these fields.
Imports Ensino
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Reporting
Imports InovarServices
Imports Telerik.Reporting

Public Class P078T
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Returns the tooltip, which the constructor sets to the full report title; SaveRGPD puts it
    ''' in the log text after the short name.
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Returns the button caption, which the constructor gets from EscolaService for this menu.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Adds a key for every ReportDataNeeded member, all False, then sets only Aluno and Turma to
    ''' True, so callers can index any member without a missing-key error.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim toReturn = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each r In [Enum].GetValues(GetType(ReportDataNeeded))
                toReturn(r) = False
            Next
            toReturn(ReportDataNeeded.Aluno) = True
            toReturn(ReportDataNeeded.Turma) = True
            Return toReturn
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' Passed to PublishWithFileName by MostraResultados; it stays True unless Print(send) is
    ''' called with False.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Holds the bytes from PublishWithFileName in whatever format GetTipo chose; it stays Nothing
    ''' until a publish succeeds.
    ''' </summary>
    Private _pdf As Byte()
    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property


    ''' <summary>
    ''' Chooses between the PrePrint path and the dialog path in Print, and tells GetTipo which
    ''' format fields to read.
    ''' </summary>
    Private _veioDoMenuRelatorios As Boolean = False
    ''' <summary>
    ''' Used only by the parameterless GeraMapa to list the students of the class.
    ''' </summary>
    Private sTurma As New InovarProfissionalDAL.DAL.TurmaService

    ''' <summary>
    ''' Zero means no student or class was chosen; the Imprime overloads and Print test for this
    ''' before printing.
    ''' </summary>
    Private _IDAluno As Integer = 0
    Private _IDTurma As Integer = 0
    Private _AnoLectivoInteiro As Integer
    Private _IDDaEscola As Integer = 0
    Private _ConfigOrdemNAturalModulos As Boolean
    Private _LogotiposRelatoriosDataTable As DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _EscolaNomeCargoOrgaoGestao As String = ""

    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean

    ''' <summary>
    ''' Set only by the dialog's Imprime overload; the PrePrint path never reads it.
    ''' </summary>
    Private _TodosAlunos As Boolean = False

    Private _AssinaturaServicosAdministracaoEscolar As Boolean = False
    Private _ImpWord As Boolean = False
    Private _ImpExcel As Boolean = False
    ''' <summary>
    ''' Cleared by SetDadosImpressao, filled with the exception text by either GeraMapa, and tested
    ''' by MostraResultados to decide between showing an error and publishing.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    Private _AnoCurricular123 As Boolean = False

    Private _IP As String = ""
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _CodigoEscolaMISI As String = ""

    Private _TipoChefeServicosAdministrativos As String = ""

    Private _NomeReduzido As Boolean = False

    ''' <summary>
    ''' Starts as PDF and is replaced by the format picked in PrePrint inside GeraMapa(data);
    ''' GetTipo reads it only on the menu path.
    ''' </summary>
    Private _formato As DownloadContentType = DownloadContentType.PDF
    ''' <summary>
    ''' Stores the path flag and registers the click action; no data is read until the button is
    ''' used.
    ''' </summary>
    Public Sub New(nomeMenu As String, veioDoMenuRelatorios As Boolean)
        Me.NomeOriginalBotao = "P078T"

        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P078T")

        Me.ButtonToolTip = "Registo individual do percurso escolar"

        _veioDoMenuRelatorios = veioDoMenuRelatorios


        Me.SetActionToPrintClick(AddressOf Print)

    End Sub

    ''' <summary>
    ''' Keeps send for MostraResultados, then runs the same flow as a click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Checks the menu-path selection first and only then opens a UI, so an incomplete selection
    ''' ends with a warning and no task.
    ''' </summary>
    Private Sub Print()
        Dim S As SessionHelper
        S = SessionHelper.GetFromSession



        ' Users flagged E_GALMELIO get no report and no message, and no student data is read or
        ' logged for them.
        If S.User.E_INOVAR Then
            Return
        End If

        Cursor = Cursors.WaitCursor

        ' Read here on the request, before the task starts, because GeraMapa passes both values on
        ' for every student.
        _AnoCurricular123 = ApplicationHelper.GetFromApplication().Config_profissional().AnoCurricular123

        _CodigoEscolaMISI = ApplicationHelper.GetFromApplication().Escola_Profissional().CodigoMISI

        ' The class comes from the session on both paths. The student is taken here only on the
        ' dialog path, because the menu path reads its students from Matriculas (or, with none,
        ' the session's student) when it prints.
        Me._IDTurma = S.Report.FK_Turma



        If _veioDoMenuRelatorios Then

            If Me._IDTurma = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma, "Impressões")
                Return
            End If
            ' The menu path needs at least one enrolment or a selected student. For example, an
            ' empty Matriculas with FK_Aluno 0 shows the warning, while an empty Matriculas with
            ' FK_Aluno 7 goes on to PrePrint.
            If S.Report.Matriculas.Count = 0 And S.Report.FK_Aluno = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno, "Impressões")
                Return
            End If

            ' PrePrint offers the output format and the administrative-services signature option,
            ' then calls Imprime(PrePrintDTO) with the choices.
            PrePrint.Open(
             AddressOf Imprime,
             Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}),
             Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.AssinaturaServicosAdministracaoEscolar, New Object() {})
            )

        Else

            Me._IDAluno = S.Report.FK_Aluno

            ' The dialog calls the five-argument Imprime through PodeImprimir with the user's
            ' choice of one student or all, and the output options.
            Dim J As New JEscolherAluno_Todos_SeleccionadoProfissional
            J.PopulateForm("Aluno Selecionado", "Todos os Alunos", True, True, True)
            J.PodeImprimir = AddressOf Imprime
            J.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Needs no selection checks, because Print already validated the menu path. The options travel
    ''' in the DTOReport so that GeraMapa(data) can read the chosen format there.
    ''' </summary>
    Private Sub Imprime(opcoes As PrePrintDTO)
        _AssinaturaServicosAdministracaoEscolar = opcoes.AssinaturaServicosAdministracaoEscolar
        SetDadosImpressao()
        Me.StartAsyncTask(Sub(data As DTOReport) GeraMapa(data), New DTOReport With {.PrePrintConfis = opcoes}, AddressOf MostraResultados)
    End Sub

    ''' <summary>
    ''' Checks only what the chosen mode needs: all students needs a class, and one student needs a
    ''' student, whatever the other one holds.
    ''' </summary>
    Private Sub Imprime(TodosAlunos As Boolean, ImpWord As Boolean, ImpExcel As Boolean, AssinaturaServicosAdministracaoEscolar As Boolean, nomeReduzido As Boolean)

        Me._TodosAlunos = TodosAlunos
        Me._ImpWord = ImpWord
        Me._ImpExcel = ImpExcel
        Me._AssinaturaServicosAdministracaoEscolar = AssinaturaServicosAdministracaoEscolar
        _NomeReduzido = nomeReduzido


        If TodosAlunos Then
            If Me._IDTurma = 0 Then
                MyMsg.W("Não indicou a turma", "Impressões")
                Return
            End If
        Else
            If _IDAluno = 0 Then
                MyMsg.W("Não indicou o(a) aluno(a)", "Impressões")
                Return
            End If
        End If

        SetDadosImpressao()
        Me.StartAsyncTask(AddressOf GeraMapa, AddressOf MostraResultados) ' não passa contexto Web
    End Sub

    ''' <summary>
    ''' Copies the school, year, configuration and caller values into fields on the request, so the
    ''' task works only from these fields.
    ''' </summary>
    Sub SetDadosImpressao()

        Dim e = ApplicationHelper.GetFromApplication().Escola

        Dim seshLect = SessionHelper.GetFromSession().AnoLectivoProfissional

        _AnoLectivoInteiro = seshLect.AnoLectivoInteiro

        _IDDaEscola = e.ID


        _ConfigOrdemNAturalModulos = ApplicationHelper.GetFromApplication().Config_profissional.ConfigOrdemNAturalModulos

        _LogotiposRelatoriosDataTable = ApplicationHelper.GetFromApplication().Escola_Profissional.LogotiposRelatoriosDataTable

        _EscolaNomeEscolaImpressao = ApplicationHelper.GetFromApplication().Escola_Profissional.NomeImpressao

        _EscolaNomeCargoOrgaoGestao = ApplicationHelper.GetFromApplication().Escola.TipoOrgaoGestao


        Me._LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios
        Me._NomeEmpresaNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.NomeEmpresaNosRelatorios
        Me._MostraLicencaNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.MostraLicencaNosRelatorios

        ' The IP and the user are stored here because SaveRGPD runs inside the asynchronous task
        ' and writes these values to the access log.
        Me._IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        Me._entUtilizador = RGPD_Helper.GetEntidadeUtilizador()

        Me._TipoChefeServicosAdministrativos = ApplicationHelper.GetFromApplication().Escola.TipoChefeServicosAdministrativos


        ' Cleared on every run so that an error from an earlier print does not block publishing
        ' this one.
        Me._ErroBarraProgresso = ""
    End Sub
    ''' <summary>
    ''' On the dialog path Word wins over Excel and PDF is the fallback. For example, ImpWord True
    ''' and ImpExcel True give WORD, and both False give PDF. On the menu path the result depends on
    ''' _formato, which is set inside the task, so a call before the task ends may still see the
    ''' default.
    ''' </summary>
    Private Function GetTipo() As DownloadContentType
        Dim cnt As DownloadContentType
        If Me._veioDoMenuRelatorios Then
            cnt = Me._formato
        Else
            cnt = If(Me._ImpWord, DownloadContentType.WORD, If(Me._ImpExcel, DownloadContentType.Excel, DownloadContentType.PDF))
        End If
        Return cnt
    End Function

    ''' <summary>
    ''' The dialog-path task, with no web context. It logs the students whose data will be read,
    ''' then builds their reports.
    ''' </summary>
    Private Sub GeraMapa()
        Try

            Dim lista As New List(Of ReportBook)

            Dim cnt = GetTipo()

            If Me._TodosAlunos = True Then
                Dim LFK_Alunos As List(Of InovarProfissionalDAL.DALDTOs.DTOListaAlunosDirectorTurma) = sTurma.DaListaAlunosTurma(Me._IDTurma)
                ' An empty class writes no log and adds no pages, so the published file is empty.
                If LFK_Alunos.Count > 0 Then
                    SaveRGPD(LFK_Alunos.Select(Function(x) x.FK_Aluno).Distinct.ToList)
                End If
                For Each itemAluno In LFK_Alunos
                    ' Every call passes an empty string and False in the same two positions on all
                    ' three paths; only the student ID changes.
                    lista.Add(P078.GerarMapa_P078(itemAluno.FK_Aluno,
                                             Me._IDTurma,
                                             Me._AnoLectivoInteiro,
                                             Me._IDDaEscola,
                                             Me._ConfigOrdemNAturalModulos,
                                             Me._LogotiposRelatoriosDataTable,
                                             Me._EscolaNomeEscolaImpressao,
                                             Me._EscolaNomeCargoOrgaoGestao,
                                             Me._LicenciadoNosRelatorios,
                                             Me._NomeEmpresaNosRelatorios,
                                             Me._MostraLicencaNosRelatorios,
                                             Me._AnoCurricular123,
                                             "",
                                             False,
                                             Me._CodigoEscolaMISI,
                                             Me._AssinaturaServicosAdministracaoEscolar,
                                             Me._TipoChefeServicosAdministrativos))
                Next
            Else
                ' _IDAluno is non-zero here because Imprime returned earlier otherwise.
                SaveRGPD(New Integer() {Me._IDAluno}.ToList)
                lista.Add(P078.GerarMapa_P078(Me._IDAluno,
                                         Me._IDTurma,
                                         Me._AnoLectivoInteiro,
                                         Me._IDDaEscola,
                                         Me._ConfigOrdemNAturalModulos,
                                         Me._LogotiposRelatoriosDataTable,
                                         Me._EscolaNomeEscolaImpressao,
                                         Me._EscolaNomeCargoOrgaoGestao,
                                         Me._LicenciadoNosRelatorios,
                                         Me._NomeEmpresaNosRelatorios,
                                         Me._MostraLicencaNosRelatorios,
                                         Me._AnoCurricular123,
                                         "",
                                         False,
                                         Me._CodigoEscolaMISI,
                                         Me._AssinaturaServicosAdministracaoEscolar,
                                         Me._TipoChefeServicosAdministrativos))

            End If

            ' Pages are added one student at a time, in list order, all in the same format from
            ' GetTipo.
            For Each r In lista
                For Each p In r.Reports
                    AddPage(p, cnt)
                Next
            Next


        Catch ex As Exception
            ' The full exception text is kept and shown to the user by MostraResultados in place
            ' of a file.
            Me._ErroBarraProgresso = ex.ToString
        Finally
            ' In Finally, so the task is marked finished whether or not the reports were built.
            Me.SetAsyncTaskAsFinished()
        End Try

    End Sub
    ''' <summary>
    ''' The PrePrint-path task. It takes its students from the session carried in data and its
    ''' format from the PrePrint options. When data is Nothing it does nothing.
    ''' </summary>
    Private Sub GeraMapa(data As DTOReport)
        If Not data Is Nothing Then
            Try
                Dim ReportLista As New List(Of ReportBook)

                ' The values of Matriculas are taken as student IDs. Distinct makes sure each
                ' student is printed and logged only once, even when several entries share one
                ' student. With no enrolments the selected student is printed.
                Dim LFK_Alunos As Dictionary(Of Integer, Integer) = data.MySession.Report.Matriculas
                Dim LFK_AlunosInt As New List(Of Integer)
                ' For example, entries 10→501, 11→501 and 12→502 give [501, 502], so one log
                ' covers both students and two reports are built. With no entries and FK_Aluno 0
                ' the list stays empty, and no log or page is made.
                If LFK_Alunos.Any Then
                    LFK_AlunosInt = LFK_Alunos.Values.Distinct.ToList
                    SaveRGPD(LFK_AlunosInt)
                ElseIf data.MySession.Report.FK_Aluno <> 0 Then
                    LFK_AlunosInt.Add(data.MySession.Report.FK_Aluno)
                    SaveRGPD(LFK_AlunosInt)
                End If

                For Each fkAluno In LFK_AlunosInt
                    ReportLista.Add(P078.GerarMapa_P078(fkAluno,
                           Me._IDTurma,
                           Me._AnoLectivoInteiro,
                           Me._IDDaEscola,
                           Me._ConfigOrdemNAturalModulos,
                           Me._LogotiposRelatoriosDataTable,
                           Me._EscolaNomeEscolaImpressao,
                           Me._EscolaNomeCargoOrgaoGestao,
                           Me._LicenciadoNosRelatorios,
                           Me._NomeEmpresaNosRelatorios,
                           Me._MostraLicencaNosRelatorios,
                           Me._AnoCurricular123,
                           "",
                           False,
                           Me._CodigoEscolaMISI,
                           Me._AssinaturaServicosAdministracaoEscolar,
                           Me._TipoChefeServicosAdministrativos))
                Next
                ' Stored in the field, not only used locally, because GetTipo in MostraResultados
                ' must publish in the same format the pages were added in.
                _formato = data.PrePrintConfis.Formato

                For Each r In ReportLista
                    For Each l In r.Reports
                        AddPage(l, _formato)
                    Next
                Next
            Catch ex As Exception
                Me._ErroBarraProgresso = ex.ToString
            Finally
                Me.SetAsyncTaskAsFinished()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The completion callback passed to StartAsyncTask. Any non-blank error text is shown as a
    ''' message; otherwise the file is published under the name Registo_Percurso_Escolar and its
    ''' bytes are kept in _pdf.
    ''' </summary>
    Private Sub MostraResultados()

        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        Else
            Me._pdf = Me.PublishWithFileName(_send, GetTipo(), "", "Registo_Percurso_Escolar")
        End If
    End Sub
    ''' <summary>
    ''' Writes one log entry covering all the given students together. The entry has the caller IP
    ''' and user saved by SetDadosImpressao, the text "short name-long name" from the two name
    ''' properties, and the fixed list of eleven personal fields.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))

        Dim listaCampos As List(Of String) = New List(Of String) From {
            "Nome",
            "Data Nascimento",
            "Telefone",
            "Tipo Identificação",
            "Número Identificação",
            "Freguesia Naturalidade",
            "Concelho Naturalidade",
            "Pai",
            "Mãe",
            "Morada",
            "Concelho Residência"
            }

        Dim Ip As String = _IP

        ' Turns the student IDs into log entities; the caller has already removed duplicates on
        ' every path except the whole-class list.
        Dim listaAlunos As List(Of MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)

        Dim rgpdLogList As New List(Of MembershipRolesProfiles.RGPD.RGPD_Log)

        Dim Logs As String = Me.NomeReduzidoRelatorio & "-" & Me.NomeExtensoRelatorio

        rgpdLogList.Add(RGPD_Helper.BuildLog(Ip, Logs, listaAlunos, listaCampos, Me._entUtilizador))

        If rgpdLogList.Any Then

            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(rgpdLogList)

        End If

    End Sub
End Class
