' Produces the punctuality-summary report for a date range, a punctuality type and a teacher. A
' click opens the pre-print dialog with those options and PDF or DOC output. The dialog then calls
' the Print overload that takes its PrePrintDTO, which fetches the data, fills the report and
' publishes it synchronously into the bytes returned by PDF. Print(send) sets whether the result
' is sent before the same dialog opens.
Imports System.ComponentModel
Imports Gizmox.WebGUI.Forms
Imports System.Windows.Forms
Imports Relatorios.Alunos
Imports InovarDal.Dal
Imports InovarMais.Core.Extensions
Imports InovarServices
Imports i9.Services
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles
Imports InovarMais.Core.Shared

Public Class EB145
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB145")
        ButtonToolTip = "Relação de Sumários de Pontualidade"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub


    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB145")
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every flag stays off, because all inputs come from the pre-print dialog rather than
            ' from the session selection.
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(val) = False
            Next
            Return res
        End Get
    End Property


    ''' <summary>
    ''' Gives the button an alternative header look: the text is hidden and a custom template is
    ''' used instead.
    ''' </summary>
    Public Overloads Sub SetSpecialStyleToHeader()
        ButtonText = ""
        ButtonCustomTemplate = "BtLetraIFundoAzul"
    End Sub

    Private Sub Print()
        PrePrint.Open(AddressOf Me.Print, Tuple.Create(PrePrint.Opcao.DataInicio_DataTermo, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.TipoPontualidade, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.Docente, New Object() {PreImpressao_Docentes.TipoCarregamento.Todos}))
    End Sub

    Private Sub Print(data As PrePrintDTO)
        Dim real As New DTOReport
        Dim service As New ImpressoesService
        ' The header reads "De dd/mm/yyyy até dd/mm/yyyy", built from the two chosen dates.
        Dim constr As New Relatorios.Alunos.EB145.Construtor With
                                                  {.DataDeXaY = "De " & data.DataInicio.To_ddmmyyyy_ZeroPadded & " até " & data.DataTermo.To_ddmmyyyy_ZeroPadded,
                                                   .IDRelatorio = Me.NomeReduzidoRelatorio}
        ' The Using blocks dispose the data source and the report after publishing, so the bytes
        ' stored in _pdf are all that remains of the run.
        Using dt = service.GetMapaEB145(data.DataInicio, data.DataTermo, data.PK_TipoSumarioPontualidade, data.PK_Docente)
            Using report As New Relatorios.Alunos.EB145(constr)
                report.AddSource(dt)
                _pdf = PublishWithFileName(report, _send, data.Formato, data.Extensao, Me.NomeReduzidoRelatorio)
            End Using
        End Using

    End Sub
End Class
