''' <summary>
''' Exposes a diploma report button that needs no report data and lists no teaching levels, with
''' "Diploma" as its long name. Both the click and Print(send) end in the private Print, which
''' creates a JDiplomasSecundarioMassa, calls Populate, shows it modally and disposes it when it
''' closes. The short name is computed on every read by passing ButtonText, itself already produced
''' by PrintHelper.DevolveNomeRelatorioComCertificacao in the constructor, through that same helper
''' again.
''' </summary>
Public Class S02_X
    Inherits ButtonReport
    Implements IAmReportButton, IHaveDadosSensiveis

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _ip As String
    Private _vista As String

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S02")
        ButtonToolTip = "Diploma"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dados = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each k As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dados(k) = False
            Next
            Return dados
        End Get
    End Property

    Private Sub Print()
        Using f As New JDiplomasSecundarioMassa
            f.Populate()
            f.ShowDialog()
        End Using
    End Sub
End Class
