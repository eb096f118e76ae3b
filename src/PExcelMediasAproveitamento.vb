' Exports averages and achievement data for the class chosen in the session as an Excel download.
' Print reads the class id and name from the session and starts an asynchronous task with GeraMapa
' as the work and MostrarExcel as the follow-up. GeraMapa loads a dictionary of tables from a
' service, recording any exception text instead. MostrarExcel then shows that error, warns when
' there is no data, or sends all tables as one .xls file.
Imports InovarMais.Core.Reporting
Imports InovarServices.EnsinoBasico
Imports InovarServices
Imports InovarMais.Core.Dto

Public Class PExcelMediasAproveitamento
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton
    Private _pdf As Byte()

    ''' <summary>
    ''' Tables keyed by name. GeraMapa fills this and MostrarExcel exports it, passing results
    ''' between the two steps with _ErroBarraProgresso.
    ''' </summary>
    Private _dados As New Dictionary(Of String, DataTable)
    Dim _idTurma As Integer
    Dim _nomeTurma As String
    Dim _ErroBarraProgresso As String = ""

    Public Sub New(nomeMenu As String)
        MyBase.New()
        Me.NomeOriginalBotao = "PExMA"
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)
        Me.ButtonToolTip = "Exportação de médias/aproveitamento para Excel"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                data(value) = False
            Next
            data(ReportDataNeeded.Turma) = True
            Return data
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional_Secundario}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        Dim session As SessionHelper = SessionHelper.GetFromSession()
        ' A FK_Turma of 0 means no class is selected, so nothing starts.
        If session.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        Else
            _idTurma = session.Report.FK_Turma
            _nomeTurma = session.Report.Nome_Turma
        End If

        StartAsyncTask(AddressOf GeraMapa, AddressOf MostrarExcel, 300, "", Nothing)
    End Sub

    Private Sub GeraMapa()
        ' Both shared fields are reset first so data or errors from an earlier run cannot leak
        ' into this one.
        _ErroBarraProgresso = ""
        _dados.Clear()

        If _idTurma = 0 Then

            Return

        End If

        Try
            _dados = InovarServices.GLOBAL_.Profissional.ProfissionalMediasAproveitamentoService.GetDadosMediasAproveitamento(_idTurma)

        Catch ex As Exception

            _ErroBarraProgresso = ex.ToString

        Finally
            ' The task is marked finished whether the load succeeded or threw, so the follow-up
            ' step still runs.
            SetAsyncTaskAsFinished()

        End Try
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

    Private Sub MostrarExcel()

        ' Trim makes whitespace-only text count as no error.
        If Trim(_ErroBarraProgresso) <> "" Then

            MyMsg.Print(_ErroBarraProgresso)

            Exit Sub

        End If


        If _dados Is Nothing OrElse _dados.Count = 0 Then

            MyMsg.W("Não existem dados para a turma indicada")
            Exit Sub

        End If

        ' The class name gets a leading space only when present. For example, "10A" gives
        ' "MediasAproveitamento 10A.xls".
        Dim nomeTurma As String = If(String.IsNullOrWhiteSpace(_nomeTurma), "", " " & _nomeTurma)

        SendFile(_dados.ExportToNewByteArrayExcel(True),
                 String.Format("MediasAproveitamento{0}.xls", nomeTurma),
                  InovarMais.Core.Shared.DownloadContentType.Excel)

    End Sub


End Class
