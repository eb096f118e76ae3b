' Lists support lessons per class and publishes them as PDF or Excel. Print opens PrePrint with
' the format choice. ReadyToPrint stores the chosen format and then either passes GeraReport as
' the callback of JImprimeApoioPorTurma for administrators or runs it for the session's report
' class. GeraReport adds one page per class from GetDados and publishes the pages together into
' _pdf.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico

Public Class EB125
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Set in ReadyToPrint before any GeraReport call, including the later call from the
    ''' administrator dialog, which reads it then.
    ''' </summary>
    Private tipo As DownloadContentType
    Private extensao As String

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB125")
        Me.ButtonToolTip = "Lista de apoios por turma"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "Interface"
    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Overloads Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) _
        Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each n In [Enum].GetValues(GetType(ReportDataNeeded))
                result(CType(n, ReportDataNeeded)) = False
            Next
            Return result
        End Get
    End Property

#End Region

    Private Overloads Sub Print()
        PrePrint.Open(AddressOf ReadyToPrint, PrePrint.Opcao.PDF_Excel)
    End Sub

    Private Sub ReadyToPrint(config As PrePrintDTO)
        Me.Cursor = Cursors.WaitCursor

        tipo = config.Formato
        extensao = config.Extensao
        Dim s = SessionHelper.GetFromSession
        If s.User.E_Administrador Then
            ' Pages are built only when the dialog calls OnEscolheuTurmas with its chosen class
            ' ids.
            Dim frm As New JImprimeApoioPorTurma With {.OnEscolheuTurmas = AddressOf GeraReport}
            frm.PopulateForm()
            frm.ShowDialog()
        Else
            ' Zero means no class is set; the cursor is restored before warning and leaving.
            If s.Report.FK_Turma = 0 Then
                Me.Cursor = Cursors.Default
                MyMsg.W("Selecione uma turma")
                Exit Sub
            End If
            Dim l As New List(Of Integer)
            l.Add(s.Report.FK_Turma)
            GeraReport(l)
        End If
        Me.Cursor = Cursors.Default
    End Sub



    Public Sub GeraReport(lIDsTurmas As List(Of Integer))
        Dim serviceMatricula As New MatriculaService
        Dim serviceTurma As New TurmaService

        ' Each class id gets its own report and page in the chosen format, using the session's
        ' school year.
        For Each IDT In lIDsTurmas
            Dim rpt As New Relatorios.Alunos.EB125.Relatorio

            Dim listaImprimir As List(Of Relatorios.Alunos.EB125.Formula) = GetDados(IDT, SessionHelper.GetFromSession.AnoLectivo.Inteiro)

            rpt.SetToReport(listaImprimir)
            Me.AddPage(rpt, tipo, False)

        Next
        ' Example: Excel gives ".xls"; any other format keeps ".pdf".
        Dim extensao1 As String = ".pdf"
        If tipo = DownloadContentType.Excel Then extensao1 = ".xls"
        _pdf = PublishWithFileName(_send, tipo, extensao1, NomeReduzidoRelatorio, False)
    End Sub

    ''' <summary>
    ''' Shared, so it needs no button instance; it yields one Formula per row of ImprimeMapa125, in
    ''' row order.
    ''' </summary>
    Public Shared Function GetDados(idTurma As Integer, anoLetivo As Integer) As List(Of Relatorios.Alunos.EB125.Formula)
        Dim lista As New List(Of Relatorios.Alunos.EB125.Formula)
        Dim tabela = New InovarServices.EnsinoBasico.ImpressoesService().ImprimeMapa125(idTurma, anoLetivo)
        For Each x As DataRow In tabela.Rows
            Dim form As New Relatorios.Alunos.EB125.Formula

            ' Column names read here must match the columns ImprimeMapa125 returns.
            form.Aluno = DataRows.Try(x, "Aluno")
            form.Ano = DataRows.Try(x, "Ano")
            form.Disciplina = DataRows.Try(x, "Disciplina")
            form.Grupo = DataRows.Try(x, "Grupo")
            form.Inicio = DataRows.Try(x, "Inicio")
            form.NProcesso = DataRows.Try(x, "NumeroProcesso")
            form.TDados = DataRows.Try(x, "TemposDados")
            form.Termo = DataRows.Try(x, "Termo")
            form.TFaltas = DataRows.Try(x, "TemposFaltas")
            form.Turma = DataRows.Try(x, "Turma")
            lista.Add(form)
        Next
        Return lista
    End Function


End Class
