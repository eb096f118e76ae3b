' Builds the EB184 student biographical record as a PDF, one page per student, from identity data
' and the enrolment notes. A click runs the parameterless Print, which checks that a student or
' enrolment is selected and opens the pre-print options dialog. The dialog calls back Print(conf),
' which packs the options into a MyData and starts PrintASync through ASyncTask. PrintASync picks
' the students and calls GenerateReport once per student, reusing the same MyData. PublishReport
' then turns the accumulated pages into _pdf, and the _send flag decides how PublishWithFileName
' delivers it.
Imports InovarAlunos.EmbeddedResources.Templates
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.MatriculasNovoLayoutService
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarMais.Core.[Shared]
Imports Relatorios.Alunos

''' <summary>
''' Classe que representa o botão "EB184 - Registo Biográfico"
''' </summary>
Public Class EB184
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed to PublishWithFileName when publishing; it stays True unless Print(send) is called
    ''' with False first.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Filled only by PublishReport, so PDF returns Nothing until a print run has published.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    ''' <summary>
    ''' Cria uma instancia da classe.
    ''' </summary>
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB184")
        Me.ButtonToolTip = "Registo Biográfico (sem dados)"
        ' Clicking the button runs the parameterless Print, which validates the selection before
        ' anything is generated.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub


    ''' <summary>
    ''' Devolve o nome extenso do relatório
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Devolve o nome reduzido do relatório
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Lets a caller choose the send behaviour before starting the same flow as a click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' These are the same six levels offered in GetPrePrintOptions, so the dialog shows
            ' exactly the levels this report supports.
            Return {InovarServices.EnsinoBasico.NivelEnsino.Pre, InovarServices.EnsinoBasico.NivelEnsino.Basico, InovarServices.EnsinoBasico.NivelEnsino.CicloPreparatorioTelescola, InovarServices.EnsinoBasico.NivelEnsino.Secundario, InovarServices.EnsinoBasico.NivelEnsino.CursosProfissionais, InovarServices.EnsinoBasico.NivelEnsino.ProfissionalCurso}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Sets every ReportDataNeeded value to False first, so the dictionary has a key for
            ' each value; only Alunos and Aluno are then set to True.
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                data(item) = False
            Next

            data(ReportDataNeeded.Alunos) = True
            data(ReportDataNeeded.Aluno) = True

            Return data
        End Get
    End Property

    Private Property mysession As SessionHelper

    ''' <summary>
    ''' Carries the options and the current student and enrolment to each GenerateReport call;
    ''' PrintASync overwrites PK_Aluno and PK_Matricula before each page.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport
        Public Property Config As PrePrintDTO
        Public Property PK_Aluno As Integer
        Public Property PK_Matricula As Integer

    End Class

    Private Function GetPrePrintOptions() As Tuple(Of PrePrint.Opcao, Object())()
        Return {
                 Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.NiveisEnsinoComDisciplinas, New Object() {InovarServices.EnsinoBasico.NivelEnsino.Pre, InovarServices.EnsinoBasico.NivelEnsino.Basico, InovarServices.EnsinoBasico.NivelEnsino.CicloPreparatorioTelescola, InovarServices.EnsinoBasico.NivelEnsino.Secundario, InovarServices.EnsinoBasico.NivelEnsino.CursosProfissionais, InovarServices.EnsinoBasico.NivelEnsino.ProfissionalCurso})
               }
    End Function

    Private Sub Print()
        Dim session As SessionHelper = SessionHelper.GetFromSession

        ' Stops with a warning only when there are no selected enrolments and no single student
        ' (FK_Aluno of 0).
        If session.Report.Matriculas.Count = 0 AndAlso session.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        ' The dialog hands the chosen PrePrintDTO to the Print(conf) overload.
        PrePrint.Open(AddressOf Print, GetPrePrintOptions)
    End Sub

    Private Sub Print(conf As PrePrintDTO)
        ' Forces PDF whatever format the dialog returned, matching the PDF content type used in
        ' PublishReport.
        conf.Formato = DownloadContentType.PDF

        Dim data As New MyData With {
            .Config = conf
            }

        Dim at As New ASyncTask(300, , Nothing)
        ' PrintASync receives data and builds every page; PublishReport, which fills _pdf, is the
        ' other delegate given to Run.
        at.Run(AddressOf Me.PrintASync, data, AddressOf PublishReport)
    End Sub

    Private Sub PrintASync(data As MyData)
        If data.Config.TodosAlunos Then

            For Each m As Matricula In (New MatriculaCollection).Where(Matricula.Columns.Fk_Turma, data.MySession.Report.FK_Turma).Load
                data.PK_Aluno = m.Fk_Aluno
                data.PK_Matricula = m.Pk_Matricula
                GenerateReport(data)
            Next

        Else
            ' With no selected enrolments, the single FK_Aluno gets one page with PK_Matricula 0,
            ' so GenerateReport reads no enrolment notes.
            If data.MySession.Report.Matriculas.Count = 0 Then
                data.PK_Aluno = data.MySession.Report.FK_Aluno
                data.PK_Matricula = 0
                GenerateReport(data)
            End If
            ' Matriculas maps enrolment key to student key, e.g. an entry with Key 12 and Value 40
            ' prints student 40 with the notes of enrolment 12.
            For Each item In data.MySession.Report.Matriculas
                data.PK_Aluno = item.Value
                data.PK_Matricula = item.Key

                GenerateReport(data)
            Next
        End If
    End Sub

    Private Sub GenerateReport(data As MyData)
        Dim msord As New MatriculasNovoLayoutService
        Dim myutils As New GLOBAL_.UtilService

        Dim identaluno As New IdentAluno(data.PK_Aluno)

        Dim concelho As String = ""
        Dim freguesia As String = ""

        Dim CodigoMatricula As String = ""
        Dim TipoDocID As String = ""
        Dim NumeroDocID As String = ""

        Dim dataNasc As String = ""
        If identaluno.NascimentoHasValue Then dataNasc = CStr(identaluno.Nascimento)

        Dim Naturalidade As String = New Nacionalidade_Misi(identaluno.Id_NaturalidadePais).Nacionalidade
        Dim TelefoneFixo As String = ""
        Dim TelefoneMovel As String = ""

        ' The first document found wins, in this order: other document, BI/CC, cedula, passport;
        ' with none, type and number stay empty.
        If identaluno.OutroDocIdent IsNot DBNull.Value Then
            NumeroDocID = identaluno.OutroDocIdent
            TipoDocID = "Outro"
        ElseIf identaluno.BiHasValue Then
            NumeroDocID = identaluno.Bi
            TipoDocID = "BI/CC"
        ElseIf identaluno.Cedula IsNot DBNull.Value Then
            NumeroDocID = identaluno.Cedula
            TipoDocID = "Cedula"
        ElseIf identaluno.Passaporte IsNot DBNull.Value Then
            NumeroDocID = identaluno.Passaporte
            TipoDocID = "Passaporte"
        End If

        If Trim(identaluno.TELEFONE1) <> "" Then
            TelefoneFixo = identaluno.TELEFONE1
        End If

        If Trim(identaluno.Telemovel) <> "" Then
            TelefoneMovel = identaluno.Telemovel
        End If


        'Concelho e Freguesia
        Dim CodConc As String = (myutils.DaCodFreguesia(CLng(myutils.TryGetValue(Of Integer)(identaluno.Id_Naturalidade, 0))))
        ' The first four characters of the freguesia code form the concelho code; Mid returns the
        ' whole string when it is shorter, and an empty code gives an empty prefix.
        Dim Cod3Conc As String = Microsoft.VisualBasic.Mid(CodConc, 1, 4)
        Dim Cod2Dist As String = Microsoft.VisualBasic.Mid(CodConc, 1, 2)

        Dim c As New Concelhos_Misi(myutils.DaIDConcelho(Cod3Conc))

        ' The concelho name is used only when the lookup did not return a new, unloaded record;
        ' otherwise it stays empty. The freguesia below follows the same rule.
        If Not c.IsNew Then
            concelho = c.Concelho
        End If

        Dim f As New Freguesias_Misi(myutils.DaIDFreguesia(CodConc))

        If Not f.IsNew Then
            freguesia = f.Freguesia
        End If

        ' Enrolment notes go into the Observacoes field only when a real enrolment key was set;
        ' key 0 leaves them empty.
        If data.PK_Matricula <> 0 Then
            Dim mat As New Matricula(data.PK_Matricula)

            If Trim(CodigoMatricula) <> "" Then
                CodigoMatricula = CodigoMatricula & vbCrLf & mat.Observacoes
            Else
                CodigoMatricula = mat.Observacoes
            End If
        End If


        ' A fresh report object per student is disposed after its page is added.
        Using manual As New Relatorios.Alunos.EB184.Relatorio
            Dim f1 As New Relatorios.Alunos.EB184.Formula

            ' Each level present in the options fills one annual-assessment list, whose length is
            ' the integer chosen for that level. Pre maps to PrimeiroCiclo, Basico to
            ' SegundoCiclo, CicloPreparatorioTelescola to TerceiroCiclo, CursosProfissionais to
            ' CEF, and ProfissionalCurso to Vocacional. Absent levels leave the list unset.
            If data.Config.NiveisEnsinoDisciplinas.ContainsKey(InovarServices.EnsinoBasico.NivelEnsino.Pre) Then
                f1.AvaliacoesAnuais_PrimeiroCiclo = DTOImplement(Of Relatorios.Alunos.EB184.Formula.AvaliacaoAnual)(New Relatorios.Alunos.EB184.Formula.AvaliacaoAnual, data.Config.NiveisEnsinoDisciplinas(InovarServices.EnsinoBasico.NivelEnsino.Pre))
            End If

            If data.Config.NiveisEnsinoDisciplinas.ContainsKey(InovarServices.EnsinoBasico.NivelEnsino.Basico) Then
                f1.AvaliacoesAnuais_SegundoCiclo = DTOImplement(Of Relatorios.Alunos.EB184.Formula.AvaliacaoAnual)(New Relatorios.Alunos.EB184.Formula.AvaliacaoAnual, data.Config.NiveisEnsinoDisciplinas(InovarServices.EnsinoBasico.NivelEnsino.Basico))
            End If

            If data.Config.NiveisEnsinoDisciplinas.ContainsKey(InovarServices.EnsinoBasico.NivelEnsino.CicloPreparatorioTelescola) Then
                f1.AvaliacoesAnuais_TerceiroCiclo = DTOImplement(Of Relatorios.Alunos.EB184.Formula.AvaliacaoAnual)(New Relatorios.Alunos.EB184.Formula.AvaliacaoAnual, data.Config.NiveisEnsinoDisciplinas(InovarServices.EnsinoBasico.NivelEnsino.CicloPreparatorioTelescola))
            End If

            If data.Config.NiveisEnsinoDisciplinas.ContainsKey(InovarServices.EnsinoBasico.NivelEnsino.Secundario) Then
                f1.AvaliacoesAnuais_Secundario = DTOImplement(Of Relatorios.Alunos.EB184.Formula.AvaliacaoAnual)(New Relatorios.Alunos.EB184.Formula.AvaliacaoAnual, data.Config.NiveisEnsinoDisciplinas(InovarServices.EnsinoBasico.NivelEnsino.Secundario))
            End If

            If data.Config.NiveisEnsinoDisciplinas.ContainsKey(InovarServices.EnsinoBasico.NivelEnsino.CursosProfissionais) Then
                f1.AvaliacoesAnuais_CEF = DTOImplement(Of Relatorios.Alunos.EB184.Formula.AvaliacaoAnual)(New Relatorios.Alunos.EB184.Formula.AvaliacaoAnual, data.Config.NiveisEnsinoDisciplinas(InovarServices.EnsinoBasico.NivelEnsino.CursosProfissionais))
            End If

            If data.Config.NiveisEnsinoDisciplinas.ContainsKey(InovarServices.EnsinoBasico.NivelEnsino.ProfissionalCurso) Then
                f1.AvaliacoesAnuais_Vocacional = DTOImplement(Of Relatorios.Alunos.EB184.Formula.AvaliacaoAnual)(New Relatorios.Alunos.EB184.Formula.AvaliacaoAnual, data.Config.NiveisEnsinoDisciplinas(InovarServices.EnsinoBasico.NivelEnsino.ProfissionalCurso))
            End If

            f1.CargoServicosAdministrativos = data.MyApp.Escola.TipoChefeServicosAdministrativos

            f1.Concelho = concelho
            f1.Freguesia = freguesia
            f1.Naturalidade = Naturalidade
            ' The report ID printed on the page is the button text.
            f1.IDRelatorio = NomeReduzidoRelatorio
            f1.NomeAluno = identaluno.Nome
            f1.DataNascimento = dataNasc
            f1.NomeMae = identaluno.Mae
            f1.NomePai = identaluno.Pai
            f1.NumDocID = NumeroDocID
            f1.NumProcesso = CStr(identaluno.NumeroProcesso)
            f1.Observacoes = CodigoMatricula
            f1.TipoDocID = TipoDocID

            manual.SetToReport(f1)
            ' Appends this student's page to the document that PublishReport later publishes as a
            ' whole.
            AddPage(manual, data.Config.Formato, False)
        End Using
    End Sub

    ''' <summary>
    ''' The list holds n references to the single newX passed in; n = 3 gives three entries, and n
    ''' of 0 or less gives an empty list.
    ''' </summary>
    Private Function DTOImplement(Of T)(ByVal newX As T, n As Integer) As List(Of T)
        Dim lstDistribuicao As New List(Of T)
        For i = 0 To n - 1
            lstDistribuicao.Add(newX)
        Next
        Return lstDistribuicao
    End Function

    Private Sub PublishReport()
        ' Publishes all pages added by GenerateReport as one PDF named after the short report name
        ' and keeps the bytes in _pdf.
        _pdf = PublishWithFileName(_send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio, False)
    End Sub

End Class
