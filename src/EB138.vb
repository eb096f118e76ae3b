' Builds a PDF listing parent meetings per teacher. It fetches the meeting blocks for the current
' reporting key and school year, groups the rows by their Disciplina_Turma value, adds one report
' page per group and publishes all pages as one document. The public Print(send) stores the send
' flag and then runs the same private routine the button click runs. The resulting bytes are
' exposed through PDF, which is set to Nothing when there are no rows.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Data
Imports Gizmox.WebGUI.Forms

Public Class EB138
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region " Properties "

    ''' <summary>
    ''' Passed to publishing as the send flag. It starts True for button clicks and keeps whatever
    ''' value the last Print(send) call set.
    ''' </summary>
    Private _send As Boolean = True

    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


#End Region

#Region " EB-138 "

    Public Sub New()
        MyBase.New()

        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB138")
        Me.ButtonToolTip = "Lista de reuniões por professor"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every value of ReportDataNeeded is listed and set to False, so this report declares
            ' no required selection data.
            For Each need As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(need) = False
            Next
            Return result
        End Get
    End Property

    Private Sub Print()
        Dim sessao As SessionHelper = SessionHelper.GetFromSession()
        Dim servicoTurma As New TurmaServiceNovoLayout
        Dim sImpressoes As New BlocosReunioesEncarregadosDeEducacaoService
        Dim dt = sImpressoes.GetBlocosReunioesEncaregadosDeEducacao2(ReportingHelper.PK_ReuniaoEncarregadoEducacao, sessao.AnoLectivo.Inteiro)
        Dim dtoReunioesEncarregadosEducacao = sImpressoes.GetBlocosReunioesEncaregadosDeEducacao(ReportingHelper.PK_ReuniaoEncarregadoEducacao)

        ' With no rows it clears _pdf and only warns.
        If dt.Rows.Count = 0 Then
            _pdf = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        ' The meeting date on every page comes from the first meeting block only, and the same
        ' value is reused for each group.
        Dim data As String = dtoReunioesEncarregadosEducacao(0).Data

        Dim turmasDisciplinas = dt.Distinct(Of String)("Disciplina_Turma")

        For Each turmaDisciplina In turmasDisciplinas
            Dim report As New Relatorios.Alunos.EB138.Relatorio(New Relatorios.Alunos.EB138.Construtor With {
                                                                .IDRelatorio = NomeReduzidoRelatorio,
                                                                .Periodo = sessao.AnoLectivo.PeriodoTexto,
                                                                .Data = data})
            ' Single quotes are doubled so the value stays a valid string literal in the row
            ' filter; a group named Mat'A becomes the filter value 'Mat''A'.
            Using dtxx = dt.SelectToDT("Disciplina_Turma = '" & Replace(turmaDisciplina, "'", "''") & "'")
                report.AddSource(dtxx)
            End Using

            Me.AddPage(report)

        Next
        ' Every page added in the loop goes into one PDF named after the short report name.
        _pdf = Me.PublishWithFileName(_send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio, False)

    End Sub

#End Region

End Class
