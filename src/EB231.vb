Imports Relatorios.Alunos
Imports i9.Services.Reports
Imports InovarDal
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports MembershipRolesProfiles.RGPD
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports Telerik.Reporting

Public Class EB231
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    Private _send As Boolean = True
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB231")
        ButtonToolTip = "Ficha de identificação do Aluno"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' _send is kept for the publish step. A plain button click leaves it True.
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result = New Dictionary(Of ReportDataNeeded, Boolean)()
            ' Every enum value starts as False, so the dictionary holds a key for each value and
            ' reading one never throws KeyNotFoundException.
            For Each o In System.Enum.GetValues(GetType(ReportDataNeeded))
                result((o)) = False
            Next

            result(ReportDataNeeded.Turma) = True
            result(ReportDataNeeded.Aluno) = True
            result(ReportDataNeeded.Alunos) = True

            Return result
        End Get
    End Property

    Private Sub Print()

        ' The click message is published before the selection check, so it is sent even when
        ' printing stops at the warning below.
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))

        Dim MySession = SessionHelper.GetFromSession()
        ' Printing needs either a list of selected enrolments or a single student; otherwise the
        ' user is warned and nothing opens.
        If (MySession.Report.Matriculas.Count = 0) AndAlso MySession.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        'pré carregamento das variáveis para RGPD antes de libertar a BW, assim não ocorrem erros quando os dados são pesquisados
        'numa nova thread
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        PrePrint.Open(AddressOf Print, New PrePrint.Opcao() {PrePrint.Opcao.ImpressaoSemDados, PrePrint.Opcao.PDF_Excel})
    End Sub

    Private Sub Print(conf As PrePrintDTO)
        Dim data As New MyData() With {.Config = conf, .ImpressaoSemDados = conf.ImpressaoSemDados}
        Dim task As New ASyncTask(300, "", Nothing)
        task.Run(AddressOf PrintASync, data,
         AddressOf PublishReport, conf)
    End Sub

    Private Sub PrintASync(data As MyData)
        ' Item2 is used as the enrolment key in SaveRGPDLog, so the order in the tuple must stay
        ' student, then enrolment.
        Dim listaIdsParaRGPD As New List(Of System.Tuple(Of Integer, Integer)) 'ID aluno / ID matricula
        If data.Config.TodosAlunos Then
            For Each oMat As DALENSINOBASICO.Matricula In New DALENSINOBASICO.MatriculaCollection().Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma, data.MySession.Report.FK_Turma).Load()
                data.IdAluno = oMat.Fk_Aluno
                If data.ImpressaoSemDados Then
                    AddPage(InovarServices.EnsinoBasico.Impressao.EB231.GetReportEmpty(), data.Config.Formato, False)
                Else
                    AddPage(InovarServices.EnsinoBasico.Impressao.EB231.GetReport(data.IdAluno, data.MySession.AnoLectivo.Inteiro), data.Config.Formato, False)
                End If
                ' The access is logged for each enrolment even when blank pages are printed,
                ' because this line runs on both branches.
                listaIdsParaRGPD.Add(System.Tuple.Create(oMat.Fk_Aluno, oMat.Pk_Matricula))
            Next
        Else
            ' In Matriculas the Key is the enrolment id and the Value is the student id, as the
            ' tuple below shows. With no list, the selected student's enrolment is printed.
            Dim matriculas = If(data.MySession.Report.Matriculas.Count = 0, New Dictionary(Of Integer, Integer) From {{data.MySession.Report.FK_Matricula, data.MySession.Report.FK_Aluno}}, data.MySession.Report.Matriculas)
            For Each kvp In matriculas
                data.IdAluno = kvp.Value
                If data.ImpressaoSemDados Then
                    AddPage(InovarServices.EnsinoBasico.Impressao.EB231.GetReportEmpty(), data.Config.Formato, False)
                Else
                    AddPage(InovarServices.EnsinoBasico.Impressao.EB231.GetReport(data.IdAluno, data.MySession.AnoLectivo.Inteiro), data.Config.Formato, False)
                End If
                listaIdsParaRGPD.Add(System.Tuple.Create(kvp.Value, kvp.Key))
            Next
        End If
        ' The log is written once, after all pages. If a report call throws first, nothing is
        ' logged.
        SaveRGPDLog(listaIdsParaRGPD)
    End Sub

    ''' <summary>
    ''' Carries the dialog options and the student being printed. IdAluno is overwritten on each
    ''' loop pass.
    ''' </summary>
    Public Class MyData
        Inherits DTOReport
        Public Property Config As PrePrintDTO
        Public Property IdAluno As Integer
        Public Property ImpressaoSemDados As Boolean
    End Class

    Private Sub PublishReport(conf As PrePrintDTO)
        ' This assigns the backing field of the read-only PDF property, so callers of Print(send)
        ' can read the bytes.
        _PDF = PublishWithFileName(_send, conf.Formato, conf.Extensao, NomeReduzidoRelatorio, False)
    End Sub

    ''' <summary>
    ''' These fields are filled in Print() on the request thread and read later by SaveRGPDLog
    ''' inside the async task.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    'método exclusivo que trata da gravação da leitura de dados SENSÌVEIS para a tabela RGPD... apenas para este relatório ->> EB231
    Protected Sub SaveRGPDLog(idAlunoIdMatricula As List(Of System.Tuple(Of Integer, Integer)))

        ' An empty list writes no log.
        If Not idAlunoIdMatricula.HasItems() Then Exit Sub

        'não processa se não são nenhuma das matrícula enviadas por parâmetro
        'Filtra o EncEdu apenas para os EE's ou seja, tipo = 9, para não registar na RGPD os EE's outros, assistentes, etc que
        'possam ser associados à matricula nas tabelas Aluno_Procurar_Ordem
        Dim dictMats = idAlunoIdMatricula.Distinct(Function(x) x.Item2).HashMatricula()
        ' Each guardian is loaded once, keyed by id. When an id is missing from these lookups, the
        ' query below falls back to new empty objects.
        Dim dictEncEdu = dictMats.Values.Distinct(Function(x) x.Fk_EncarregadoEducacao).HashEncEdc()
        'Grava na CV_RGPD para os organismos ligados ao Aluno, Aluno+Encarregado Educação, outros assistentes
        'Grava um log RGPD consoante o conjunto de dados respeitantes a cada ente Aluno/EncEdu

        Dim listaIds As List(Of IdsAlunoMatricula) = (From ids In idAlunoIdMatricula
            Let fkEncEdu = dictMats.Try(ids.Item2, New DALENSINOBASICO.Matricula).Fk_EncarregadoEducacao
            Let eeProprio = dictEncEdu.Try(fkEncEdu, New DALIDENT.EncarregadoEducacao).Tipo = 9
            Select New IdsAlunoMatricula(ids.Item1, ids.Item2, fkEncEdu, eeProprio, AppItem.Alunos)).ToList

        ' These labels are what the log records as read for each entity type. They must change if
        ' the fields shown on the report change.
        Dim dictCampos = New Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String))
        dictCampos(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Aluno) = New List(Of String) From {"Data de nascimento", "Doc. Ident", "NIF", "NISS", "Morada", "Contactos", "Foto do aluno"}
        dictCampos(InovarServices.RGPD_Helper.TipoEntidadeRGPD.EE) = New List(Of String) From {"Contactos"}
        dictCampos(InovarServices.RGPD_Helper.TipoEntidadeRGPD.JP) = New List(Of String) From {"Contactos"}
        dictCampos(InovarServices.RGPD_Helper.TipoEntidadeRGPD.ORG) = New List(Of String) From {"Morada", "Contactos"}
        dictCampos(InovarServices.RGPD_Helper.TipoEntidadeRGPD.ASE_NEE) = New List(Of String) From {"ASE", "NEE"}

        InovarServices.RGPD_Helper.SaveRGPDLogAlunosMatriculas(listaIds, True, True, True, True, True, True, _ip, "LandaRia", _vista, _entUtilizador, dictCampos)
    End Sub
End Class
