' Builds the current-year biographical record for basic education for one or more students of a
' class, and records which personal data was shown. A print request first captures the user
' entity, caller IP and view name, and checks the class or student selection. It then hands an
' async task either the whole class or the selected students, adding one report page per student.
' The chosen format and extension are kept in fields between the request and page creation. Finish
' publishes all pages, exposes the bytes through PDF and writes the RGPD log for every printed
' student id.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.IDENT
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_

Imports MembershipRolesProfiles.RGPD
Imports MembershipRolesProfiles.Utilizadores
Imports Relatorios.Alunos.EB014.Formula

Public Class EB014
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Passed to PublishWithFileName in Finish; it stays True unless Print(send) sets it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _fromMatriculas As Boolean
    ''' <summary>
    ''' User entity, caller IP and view name are captured in Print and only read in SaveRGPDLog.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    ''' <summary>
    ''' Collects the key of each student printed by GerarMapa014, which becomes the subject list of
    ''' the RGPD log.
    ''' </summary>
    Private IdsAlunos As New List(Of Integer)

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    Public Sub New(allowTurma As Boolean)
        ' allowTurma decides whether a class must be selected first and whether the options dialog
        ' offers printing all students.
        _fromMatriculas = allowTurma
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), "EB014")
        ButtonToolTip = "Registo biográfico (Básico) do corrente ano"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' The short name is also used as the page id and the published file name.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {
                NivelEnsino.SegundoCiclo,
                NivelEnsino.TerceiroCiclo,
                NivelEnsino.PrimeiroCiclo
            }
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every report data option starts False, then only class and student are requested.
            Dim dataNeed As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each v As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                dataNeed(v) = False
            Next
            dataNeed(ReportDataNeeded.Turma) = True
            dataNeed(ReportDataNeeded.Aluno) = True
            Return dataNeed
        End Get
    End Property

    Private Sub Print()
        Dim ses = SessionHelper.GetFromSession()

        ' Captured before any printing so the RGPD log written in Finish can name the user, IP and
        ' report view.
        Me._entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        Me._ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        Me._vista = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio

        ' The email communications path shows no options dialog and prints only the session
        ' student, as PDF.
        If ReportingHelper.From_Comunicacoes_Email Then
            Imprime(False, InovarMais.Core.Shared.DownloadContentType.Pdf, ".pdf")

        Else
            If Me._fromMatriculas Then

                ' Class printing needs a class in the session; without one, a warning is shown and
                ' nothing runs.
                If ses.Report.FK_Turma = 0 Then
                    MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma) : Exit Sub
                End If

                ' This dialog adds the all-students option; the other branch offers only PDF or
                ' DOC.
                PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC)

            Else
                PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.PDF_DOC)
            End If
        End If

    End Sub

    Private Sub Imprime(todosalunos As Boolean, tipo As InovarMais.Core.Shared.DownloadContentType, extensao As String)
        ' Printing everyone skips the student check; otherwise a student must be in the session.
        If todosalunos OrElse ValidStudent() Then
            ' Format and extension go into fields because ImprimeMapa014 reads _tipo when it adds
            ' pages later, inside the async task.
            _tipo = tipo
            _extensao = extensao
            Dim data As New DTOReport
            data.PrePrintConfis = New PrePrintDTO _
                    With {.Formato = tipo, .Extensao = extensao}
            ' The chosen printing routine runs first in the ASyncTask, then Finish publishes and
            ' logs.
            Call New ASyncTask(300, "", Nothing).Run(If(todosalunos, Sub() PrintAll(data), Sub() PrintSelected(data)), Sub() Finish(data))
        End If
    End Sub

    ''' <summary>
    ''' Adapter for the pre-print dialog callback that unpacks its DTO.
    ''' </summary>
    Private Sub Imprime(data As PrePrintDTO)
        Imprime(data.TodosAlunos, data.Formato, data.Extensao)
    End Sub

    Private Function ValidStudent() As Boolean
        Dim ses = SessionHelper.GetFromSession()
        If ses.Report.FK_Aluno = 0 Then
            ' The warning is suppressed on the email path, which has no dialog; returning False
            ' still stops the print.
            If Not ReportingHelper.From_Comunicacoes_Email Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            End If
            Return False
        End If

        Return True
    End Function

    Private Sub PrintAll(data As DTOReport)
        ' Passes 0 rather than a student id, leaving the choice of students to
        ' DaListaAlunosTurmaParaEB014.
        GerarMapa014(0, data)
    End Sub

    Private Sub PrintSelected(data As DTOReport)
        Dim alunosSelecionados = data.MySession.Report.Matriculas.Values.ToList()

        ' The session's current student is always printed, and is added only when not already
        ' selected, so it is not printed twice.
        If Not alunosSelecionados.Contains(data.MySession.Report.FK_Aluno) Then
            alunosSelecionados.Add(data.MySession.Report.FK_Aluno)
        End If

        For Each idAluno In alunosSelecionados
            GerarMapa014(idAluno, data)
        Next
    End Sub

    Private Sub GerarMapa014(pkAluno As Integer, data As DTOReport)
        Dim turmaservice As New TurmaServiceNovoLayout()
        Dim imprService As New ImpressoesService()

        Dim idTurma = data.MySession.Report.FK_Turma

        ' The class's per-level lookup is read once to get the first-cycle flag used by every
        ' page.
        Dim pertenceAoPrimeiroCiclo As Boolean = New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(idTurma)(NivelEnsino.PrimeiroCiclo)

        ' Each entry maps a key used as student id to three strings, read by position below:
        ' enrolment id, year and class name.
        Dim alunos As Dictionary(Of Integer, List(Of String)) = turmaservice.DaListaAlunosTurmaParaEB014(idTurma, pkAluno)
        For Each idAluno In alunos
            Dim matricSessao As Integer = idAluno.Key
            Dim matric = idAluno.Value(0)
            Dim anoTurma = idAluno.Value(1)
            Dim nomeTurma = idAluno.Value(2)

            Dim legenda As New List(Of String)
            ' The assessment window runs from the class's first-period start to its third-period
            ' end; the legend list is passed in and its entries are later joined on the page.
            Dim dt As DataTable = imprService.ImprimirMapa014(CInt(matric),
                                                             idTurma,
                                                             data.MySession.AnoLectivo.Inteiro,
                                                             data.MySession.ConfigTurmaGlobal.Inicio1P(idTurma),
                                                             data.MySession.ConfigTurmaGlobal.Fim3P(idTurma),
                                                             legenda, data.MyApp.Escola.Acores, pertenceAoPrimeiroCiclo)

            ImprimeMapa014(matricSessao, matric, dt, anoTurma, nomeTurma, legenda, pertenceAoPrimeiroCiclo, data)

            ' Recorded after the page is built, so the RGPD log lists the students who were
            ' processed.
            Me.IdsAlunos.Add(matricSessao)
        Next
    End Sub

    Private _tipo As InovarMais.Core.Shared.DownloadContentType
    Private _extensao As String

    Private Sub ImprimeMapa014(idAluno As Integer, idMatricula As Integer, dt As DataTable, ano As String,
                               nomeTurma As String, legenda As List(Of String), is1Ciclo As Boolean, data As DTOReport)

        Dim matServ As New MatriculasNovoLayoutService()
        Dim utilSer As New InovarServices.GLOBAL_.UtilService()
        Dim rpt As New Relatorios.Alunos.EB014.Relatorio()
        Dim data1 As New Relatorios.Alunos.EB014.Formula()

        Dim dalAluno As InovarDal.DALIDENT.IdentAluno = New InovarDal.DALIDENT.IdentAluno(idAluno)

        Dim concelho As String = ""
        Dim freguesia As String = ""
        Dim numOrdem As String = ""
        Dim obs As String = ""

        Dim dataNasc As String = ""
        Dim numBI As String = ""
        Dim telefone As String = ""

        If dalAluno.NascimentoHasValue Then dataNasc = dalAluno.Nascimento

        ' Document number priority is other ID document, then BI, then cedula, then passport; the
        ' first one present wins.
        If dalAluno.OutroDocIdent IsNot DBNull.Value Then
            numBI = dalAluno.OutroDocIdent
        ElseIf dalAluno.BiHasValue Then
            numBI = dalAluno.Bi
        ElseIf dalAluno.Cedula IsNot DBNull.Value Then
            numBI = dalAluno.Cedula
        ElseIf dalAluno.Passaporte IsNot DBNull.Value Then
            numBI = dalAluno.Passaporte
        End If

        If Trim(dalAluno.TELEFONE1) <> "" Then telefone = dalAluno.TELEFONE1
        ' Mobile is checked last, so when both numbers exist the mobile replaces the landline.
        If Trim(dalAluno.Telemovel) <> "" Then telefone = dalAluno.Telemovel

        Dim codFreguesia As String = utilSer.DaCodFreguesia(utilSer.TryGetValue(Of Integer)(dalAluno.Id_Naturalidade, 0))
        ' The municipality code is the first four characters of the parish code (Mid is 1-based);
        ' for example, a six-character code yields its first four characters.
        Dim codConcelho As String = Mid(codFreguesia, 1, 4)
        Dim codPais As String = Mid(codFreguesia, 1, 2)

        Dim dalConcMisi As InovarDal.DALMISI.Concelhos_Misi = New InovarDal.DALMISI.Concelhos_Misi(utilSer.DaIDConcelho(codConcelho))
        ' IsNew means no record was loaded for that id, so the name stays empty.
        If Not dalConcMisi.IsNew Then concelho = dalConcMisi.Concelho

        Dim dalFregMisi As InovarDal.DALMISI.Freguesias_Misi = New InovarDal.DALMISI.Freguesias_Misi(utilSer.DaIDFreguesia(codFreguesia))
        If Not dalFregMisi.IsNew Then freguesia = dalFregMisi.Freguesia

        ' A non-zero enrolment id converts to True; zero skips the order number, transition and
        ' notes.
        If idMatricula Then
            Dim matricula As New Matricula(idMatricula)

            If matricula.NumeroOrdemTurmaHasValue Then numOrdem = matricula.NumeroOrdemTurma

            ' The transition mention is looked up only when at least one third-period grade is not
            ' '--'.
            If dt.Select("Nota_TerceiroPeriodo <> '--'").Length > 0 Then
                data1.Transita = matServ.ListarMencaoByIdMatricula(matricula.Pk_Matricula, matricula.Fk_Turma)
            End If

            If Trim(obs) <> "" Then
                obs = obs & vbNewLine & matricula.Observacoes
            Else
                obs = matricula.Observacoes
            End If
        End If

        ' CEF course text is appended even when the enrolment block was skipped.
        obs = obs & New MatriculaService().Get_CursosCEFAluno({idMatricula}.ToList())

        Dim estabs = matServ.DaEscolaAntesEDepoisDaTransferencia(idMatricula)
        Dim transito = ""

        ' The helper returns the source and destination schools; an empty first entry means no
        ' transfer text.
        If estabs(0) <> "" Then
            transito = "Transferido da " & estabs(0) & " para " & estabs(1)
        End If

        data1.Ano = ano
        data1.AnoLetivo = data.MySession.AnoLectivo.Texto
        data1.Concelho = concelho
        data1.DataNascimento = dataNasc
        data1.Freguesia = freguesia
        data1.IDRelatorio = Me.NomeReduzidoRelatorio
        ' Duplicate legend entries are removed and the rest joined with '; ', so {a, b, a} gives
        ' 'a; b'.
        data1.Legenda = String.Join("; ", legenda.Distinct())
        data1.NomeAluno = dalAluno.Nome
        data1.NomeMae = dalAluno.Mae
        data1.NomePai = dalAluno.Pai
        data1.NumBI = numBI
        data1.NumOrdem = numOrdem
        data1.NumProcesso = dalAluno.NumeroProcesso
        data1.NumTelefone = telefone
        data1.Observacoes = obs
        data1.Transferencia = transito
        data1.Turma = nomeTurma
        data1.PertencePrimeiroCiclo = is1Ciclo

        ' Absence totals are read from the first row only and default to 0 when a column is
        ' missing; an empty table leaves them unset.
        If dt.Rows.Count > 0 Then
            data1.TotalFaltas = dt.Rows(0).Try(Of Integer)("TotalFaltas", 0)
            data1.Injustificadas = dt.Rows(0).Try(Of Integer)("Injustificadas", 0)
        End If

        ' Each row becomes an Avaliacao entry in the report's grade list.
        data1.Avaliacoes = dt.ToTypedList(Of Avaliacao)

        rpt.SetToReport(data1)

        ' Adds one page per student in the format stored by Imprime; the table is disposed once
        ' the page holds its data.
        AddPage(rpt, Me._tipo, False)
        dt.Dispose()
    End Sub

    Private Sub Finish(data As DTOReport)
        ' Publishes every page added during the task under the short report name and keeps the
        ' bytes for the PDF property.
        Me._pdf = PublishWithFileName(_send, data.PrePrintConfis, Me.NomeReduzidoRelatorio)

        SaveRGPDLog(Me.IdsAlunos)
    End Sub

    Private Sub SaveRGPDLog(alunos As IEnumerable(Of Integer))

        ' Nothing is logged when no student was printed; the listed categories match the birth
        ' date, document number and phone shown on each page.
        If alunos.HasItems Then
            Dim dados As List(Of String) = {"Data de nascimento", "Doc. Ident", "Contactos"}.ToList()
            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(Me._ip, Me._vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(alunos.ToList), dados, Me._entUtilizador))
        End If

    End Sub

End Class
