' Builds the support-proposal report for one pupil or all listed pupils, in PDF or Excel. Print
' opens PrePrint with the all-pupils and format options. StartPrinting copies the format, the
' ReportingHelper selections and the session year text into fields. It then runs StartPrint and
' FinishPrint through ASyncTask, both receiving the same DTOReport. StartPrint adds pages through
' GeraReport, which delegates to Impressao.EB123, and FinishPrint publishes with the pre-print
' settings into _pdf. The work reads only the fields, so they must be filled before async.Run.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico

Public Class EB123
    Inherits ButtonTelerik
    Implements IAmReportButton
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _TipoFicheiro As DownloadContentType
    Private _AlunosSeleccionadoRelatoriosApoio As DtoApoiosImpressoes
    Private _ListaRelatoriosApoio As List(Of DtoApoiosImpressoes)
    Private _anoLetivo As String

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB123")
        Me.ButtonToolTip = "Proposta de apoio"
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

    ''' <summary>
    ''' Every value is left False, so this report declares no data as needed.
    ''' </summary>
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
        PrePrint.Open(AddressOf StartPrinting, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_Excel)
    End Sub

    Private Sub StartPrinting(data As PrePrintDTO)
        Dim param As New DTOReport
        _TipoFicheiro = data.Formato
        param.PrePrintConfis = data
        ' Copied here because ImprimeSoUm and ImprimeTodos read these fields, not ReportingHelper.
        _AlunosSeleccionadoRelatoriosApoio = ReportingHelper.AlunosSeleccionadoRelatoriosApoio
        _ListaRelatoriosApoio = ReportingHelper.ListaRelatoriosApoio
        _anoLetivo = SessionHelper.GetFromSession().AnoLectivo.Texto

        Dim async As New ASyncTask(300, "", Nothing)

        ' StartPrint builds the pages and FinishPrint publishes them, both working from this same
        ' param.
        async.Run(AddressOf StartPrint, param, AddressOf FinishPrint, param)

    End Sub
    ''com ASync 

    Private Sub StartPrint(param As DTOReport)
        If param.PrePrintConfis.TodosAlunos Then 'Todos os Alunos
            ImprimeTodos()
        Else ' Soh um aluno
            ImprimeSoUm()
        End If
    End Sub

    Private Sub FinishPrint(param As DTOReport)
        ' Publishes whatever pages were added, including none when both checks stopped early.
        _pdf = PublishWithFileName(_send, param.PrePrintConfis, Me.NomeReduzidoRelatorio)
    End Sub

    Private Sub ImprimeTodos()

        Me.Cursor = Cursors.WaitCursor
        ' A null list and an empty list give the same warning, restore the cursor and add no page.
        If _ListaRelatoriosApoio Is Nothing Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem Alunos")
            Exit Sub
        End If

        If _ListaRelatoriosApoio.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem Alunos")
            Exit Sub
        End If
        GeraReport(_ListaRelatoriosApoio)

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub ImprimeSoUm()
        Me.Cursor = Cursors.WaitCursor
        ' Without a selected pupil nothing is added and the cursor is restored before the warning.
        If _AlunosSeleccionadoRelatoriosApoio Is Nothing Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não seleccionou o Aluno")
            Exit Sub
        End If
        Dim Lista As New List(Of DtoApoiosImpressoes)
        Lista.Add(_AlunosSeleccionadoRelatoriosApoio)
        GeraReport(Lista)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The list, year text, report name and chosen format travel in Dados; the service result goes
    ''' straight to AddPage.
    ''' </summary>
    Sub GeraReport(l As List(Of DtoApoiosImpressoes))
        Dim service As New Impressao.EB123
        Dim dados As New Impressao.EB123.Dados
        dados.l = l
        dados.AnoLectivo = _anoLetivo
        dados.NomeReduzidoRelatorio = Me.NomeReduzidoRelatorio
        dados.TipoFicheiro = _TipoFicheiro
        Me.AddPage(service.Imprimir(dados))
    End Sub


End Class
