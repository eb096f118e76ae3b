' Produces the class characterisation report (CT2) for the class chosen in the session. A click
' runs Print, which opens the pre-print dialog with only the PDF_DOC option. Its callback,
' RecebeConfig, first builds the page through ImprimeMapa, then publishes it and keeps the
' returned bytes in _pdf. ImprimeMapa reads the class key and name from session.Report and loads
' the class's characterisation questionnaire and student list. It then adds one page built by
' MostrarCaraterizacaoTurma.GetCT2.
Imports InovarServices
Imports InovarDal.DataStructRegular
Imports InovarDal.DataStructRegular.Profissional
Imports InovarDal.DataStructRegular.Profissional.Informacao_Estabelecimento
Imports InovarDestaques
Imports GUICaracterizacao
Imports InovarServices.QuestionarioService

Public Class CT2_profissional
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Private _pdf As Byte()

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Looks up a certified report name keyed by this object's ToString() text; when that
            ' lookup returns an empty string, ButtonText is shown instead.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property
    ''' <summary>
    ''' Starts True, so an ordinary button click publishes with send True; Print(send) overwrites it
    ''' and the new value is kept for later runs.
    ''' </summary>
    Private _send As Boolean = True

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Call Print()
    End Sub


    Public Sub New(nomeMenu As String, Optional bt_text As String = "CT2_profissinal")
        MyBase.New()
        NomeOriginalBotao = bt_text

        ' NomeOriginalBotao was just set to bt_text, so the same value goes into both the
        ' original-name and the text arguments of the certified-name lookup.
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, bt_text)

        Me.ButtonToolTip = "Caracterização de turma"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value gets a False entry first so the dictionary has a key
            ' for each one; then only Turma is switched on, since ImprimeMapa reads the class from
            ' session.Report.
            Dim res = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each rep In [Enum].GetValues(GetType(ReportDataNeeded))
                res(CType(rep, ReportDataNeeded)) = False
            Next
            res(ReportDataNeeded.Turma) = True
            Return res
        End Get
    End Property

    Private Sub Print()
        PrePrint.Open(AddressOf RecebeConfig, New PrePrint.Opcao() {PrePrint.Opcao.PDF_DOC})
    End Sub

    Private Sub RecebeConfig(data As PrePrintDTO)
        Dim session As SessionHelper = SessionHelper.GetFromSession
        ' The page must be added before Publish runs. toWord is True only when the chosen format
        ' is Word, and GetCT2 receives it so the page is built for that format.
        Call ImprimeMapa(data.Formato = InovarMais.Core.Shared.DownloadContentType.Word)
        Me._pdf = Publish(_send, data.Formato, data.Extensao, "", False, "")

    End Sub

    Private Sub ImprimeMapa(toWord As Boolean)


        Dim session As SessionHelper = SessionHelper.GetFromSession

        Dim Nome_Turma As String = session.Report.Nome_Turma
        Dim FK_Turma As Integer = session.Report.FK_Turma
        '----------------------------------
        ' GET DO ESTADO DA TURMA (CARACTERIZACAO)
        '----------------------------------
        Dim ts As IDadosExtraTurmaService = New InovarServices.DadosExtraTurmaProfissionalService()

        ' The stored characterisation state of the class supplies the questionnaire placed in the
        ' TurmaHelper below.
        Dim estado As ConfigTurmaCaracterizacao = ts.Get(Of ConfigTurmaCaracterizacao)(FK_Turma)
        ' The helper's class label joins the profissional year name and the class name with a
        ' space, so "12º" and "B" give "12º B".
        Dim _turmaService As New InovarProfissionalDAL.DAL.TurmaService()
        '----------------------------------
        ' TURMA HELPER PARA IMPRIMIR CABEÇALHOS 
        ' E FUTUROS USOS DE INREFACE
        '----------------------------------

        Dim turma = New TurmaHelper() With {
                .Ano = CStr(_turmaService.DaAnoDaTurmas(FK_Turma)),
                .Turma = session.ReportProfissional.NomeAnoDoProfissional & " " & Nome_Turma,
                .IDTurma = FK_Turma,
                .EscolaDaTurma = _turmaService.GetEscolaDaTurma(FK_Turma),
                .QuestionarioCaracterizacao = estado.GetQuestionario
            }
        ' An empty student dictionary shows a warning and adds no page; otherwise all entries go
        ' to GetCT2 together with the class helper and the profissional characterisation info.
        Dim alunos As Dictionary(Of Integer, String) = UtilsProfissional.DaListaDeAlunosCaracterizacaoProfiissional(FK_Turma)

        If alunos.Count = 0 Then
            ShowWarningMessage()
            Return
        End If
        AddPage(MostrarCaraterizacaoTurma.GetCT2(alunos, turma, UtilsProfissional.GetInfoCaracterizacao_profissional, toWord))


    End Sub

    Public Class DadosDosAlunos
        Public Property ID_Aluno As Integer
        Public Property ID_Matricula As Integer
        Public Property ID_SituacaoMatricula As Integer
        Public Property Num_Processo As Integer
        Public Property Nome_Aluno As String

    End Class

End Class
