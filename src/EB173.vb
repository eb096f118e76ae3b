' Produces the student work-appraisal report as a PDF, for one student or for every student of the
' session's class. A click runs Print(), which checks that a student or enrolment is selected and
' then opens PrePrint for period, format and the all-students option. The callback Print(conf)
' either pages through the class list or calls PrintOne. PrintComunicacoes reaches PrintOne
' directly with caller-supplied values. IsAvaliacaoFinal decides which period dates filter the
' class list and is passed to the generator, which lets subclasses switch to the interim variant.
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico.Impressao.EB173
Imports System.Collections.Generic


Public Class EB173
    Inherits ButtonTelerik
    Implements IAmReportButton, IAmReportComunicacoes

#Region "Variaveis de configuração"
    ''' <summary>
    ''' Handed to every publish call; Print(send) and PrintComunicacoes overwrite it.
    ''' </summary>
    Private _send As Boolean = True
#End Region

#Region "Variaveis de resultado"
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
#End Region

#Region "Imprimir/Constructors"
    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB173")
        ButtonToolTip = "Apreciação do trabalho desenvolvido pelo aluno"
        IsAvaliacaoFinal = True
        SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region

#Region "Metados de conexao com o buttonprint"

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
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each reportitem As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(reportitem) = False
            Next
            Return ret
        End Get
    End Property
#End Region

#Region "Preprint do Resultado"

#Region "Preprint"
    ''' <summary>
    ''' Protected so subclasses can change it in their constructor; it is read in Print(conf) and
    ''' PrintOne.
    ''' </summary>
    Protected Property IsAvaliacaoFinal As Boolean = True

    Private Sub Print()
        Dim data As SessionHelper = SessionHelper.GetFromSession
        ' Passes when either a student or at least one enrolment is selected; the single-student
        ' path in Print(conf) still needs FK_Aluno.
        If data.Report.FK_Aluno = 0 AndAlso data.Report.Matriculas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.Periodo, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.TodosAlunos)
    End Sub
#End Region

#Region "Geração para um aluno"
    Private Sub Print(conf As PrePrintDTO)
        Dim mysession As SessionHelper = SessionHelper.GetFromSession
        Dim impressao = New InovarServices.EnsinoBasico.Impressao.EB173()
        If conf.TodosAlunos Then
            ' Cut-off date for the class list; it stays at 1 Jan 3000 for any period other than 1
            ' or 2.
            Dim dataInicio As New DateTime(3000, 1, 1)
            ' For period 2, the final variant uses the start of the third period and the interim
            ' variant the day after the second interim date; period 1 does the same with the
            ' second period start and the first interim date.
            If conf.Periodo = 2 Then
                If IsAvaliacaoFinal Then
                    dataInicio = mysession.ConfigTurmaGlobal.Inicio3P(mysession.Report.FK_Turma)
                Else
                    Dim dat As DateTime = mysession.ConfigTurmaGlobal.Intercalar2P(mysession.Report.FK_Turma)
                    dataInicio = dat.AddDays(1)
                End If

            End If
            If conf.Periodo = 1 Then
                If IsAvaliacaoFinal Then
                    dataInicio = mysession.ConfigTurmaGlobal.Inicio2P(mysession.Report.FK_Turma)
                Else
                    Dim dat As DateTime = mysession.ConfigTurmaGlobal.Intercalar1P(mysession.Report.FK_Turma)
                    dataInicio = dat.AddDays(1)
                End If


            End If


            Dim list = (New TurmaServiceNovoLayout).DaListaAlunosTurma(mysession.Report.FK_Turma, dataInicio)
            ' Sorted before paging, so the PDF follows the order SetStudentsSorted derives from
            ' name, order number and process.
            Utils.SetStudentsSorted(list, Function(x) x.NomeAluno, Function(x) x.Ordem, Function(x) x.Processo)
            For Each aluno In list
                ' Pages are collected with AddPage and published together once the loop ends.
                AddPage(impressao.Generate(conf.Periodo, aluno.PK_Aluno, mysession.AnoLectivo.Inteiro, IsAvaliacaoFinal), InovarMais.Core.Shared.DownloadContentType.PDF, False)
            Next

            _PDF = PublishWithFileName(_send, InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio, False)
        Else
            ' Single-student path: without FK_Aluno nothing is generated.
            If mysession.Report.FK_Aluno = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                Exit Sub
            End If
            PrintOne(mysession.Report.FK_Aluno, conf.Periodo, mysession.AnoLectivo.Inteiro)
        End If

    End Sub

#End Region

#Region "Geração"


    Protected Sub PrintOne(idAluno As Integer, periodo As Integer, anoLetivo As Integer)
        Dim impressao = New InovarServices.EnsinoBasico.Impressao.EB173()
        ' Publishes the single generated document directly, without the page list.
        _PDF = Me.PublishWithFileName(impressao.Generate(periodo, idAluno, anoLetivo, IsAvaliacaoFinal), _send, InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)

    End Sub

    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ClearPages()
        _PDF = Nothing
        _send = send
        dtoR.PrePrintConfis.TodosAlunos = False
        PrintOne(idAluno, dtoR.PrePrintConfis.Periodo, dtoR.MySession.AnoLectivo.Inteiro)
    End Sub

#End Region

#End Region

End Class
