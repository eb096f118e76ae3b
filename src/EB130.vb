' Prints EB130 for the empresa chosen in the session. Print refuses to run while FK_Empresa is 0,
' then Imprime fetches the values from ImpressoesService.GetMapaEB130, passes them with a new
' Formula to UtilService.SetValuesOfDictionaryTo, binds the formula to the report and publishes it
' into _pdf. _send carries the flag from Print(send) into the publish call, and NeededData
' requests nothing.
Imports Relatorios.Alunos.EB130
Imports InovarDal
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarServices.EnsinoBasico
Public Class EB130
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Starts True; a click uses True until a Print(send) call replaces it, and that value then
    ''' persists for later clicks.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf() As Byte
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB130")
        Me.ButtonToolTip = "Ficha da Empresa"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property


    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {} ' em todos
        End Get
    End Property
    ''' <summary>
    ''' Quais os dados necessários a recolher
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim load As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                load(item) = False
            Next

            Return load
        End Get
    End Property

    Private Sub Print()
        Dim sessao = SessionHelper.GetFromSession
        ' An id of 0 means no empresa is selected; the check runs before the wait cursor is set,
        ' so this exit needs no cursor reset.
        If sessao.Report.FK_Empresa = 0 Then
            MyMsg.W("Não selecionou a empresa")
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Imprime(sessao.Report.FK_Empresa)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Imprime(pkEmpresa As Integer)
        Dim applicaion = ApplicationHelper.GetFromApplication
        Using Report As New Global.Relatorios.Alunos.EB130.Relatorio
            Dim uService As New InovarServices.GLOBAL_.UtilService
            Dim formula As New Formula

            'Os dados
            uService.SetValuesOfDictionaryTo((New InovarServices.EnsinoBasico.ImpressoesService).GetMapaEB130(pkEmpresa).ToDictionary(Function(key) key.Key, Function(value) CObj(value.Value)), formula)

            ' Before this, the map's pairs are rebuilt as a dictionary with Object values via
            ' CObj, the shape SetValuesOfDictionaryTo takes; unlike EB128 there is no row check,
            ' so publishing runs whatever the map returns.
            Report.SetToReport(formula)
            Me._pdf = PublishWithFileName(Report, Me._send, [Shared].DownloadContentType.PDF_FILE, ".pdf", Me.NomeReduzidoRelatorio)
        End Using

    End Sub
End Class
