Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports System.Collections.Generic
Imports InovarServices.EnsinoBasico.Impressao
Public Class EB179
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB179")
        ButtonToolTip = "Alunos com senha que não almoçaram na cantina"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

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

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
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
            Dim result = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each DV As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(DV) = False
            Next

            Return result
        End Get
    End Property

    Public Function CanShow() As Boolean
        Return ApplicationHelper.GetFromApplication().Config.EscolaUsaProgramaSige3
    End Function

    Private Sub Print()
        ' Checked again at print time because Imprime is given the SIGE web service URL from the
        ' same application configuration.
        If CanShow() = False Then
            MyMsg.W("É necessário ter o SIGE configurado e activado para gerar o relatório.")
        Else
            PrePrint.Open(AddressOf DatasEscolhidas, PrePrint.Opcao.Data_Hora, PrePrint.Opcao.PDF_Excel)
        End If
    End Sub

    Private Sub DatasEscolhidas(opcoes As PrePrintDTO)
        ' This method runs without ASyncTask, so the wait cursor covers the whole report
        ' generation.
        Me.Cursor = Cursors.WaitCursor
        ' Cleared first so that PDF returns Nothing, not the previous run's bytes, when this run
        ' finds no records.
        _pdf = Nothing

        Dim MySession = SessionHelper.GetFromSession()
        Dim Report As Relatorios.Alunos.EB179_AlunosNaoAlmoc = New InovarServices.EnsinoBasico.Impressao.EB179().Imprime(opcoes.Data, opcoes.Hora, ApplicationHelper.GetFromApplication().Config.Sige3WebServiceURL)
        ' Nothing from Imprime means there is nothing to print, so a warning shows and nothing is
        ' published.
        If Report Is Nothing Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
        Else
            AddPage(Report, opcoes.Formato, False)
            _pdf = PublishWithFileName(_send, opcoes, NomeReduzidoRelatorio)
        End If

        Me.Cursor = Cursors.Default
    End Sub

End Class
