''' <summary>
''' A report button that opens the JCertificadosSecundarioMassa form when printed: it calls
''' Populate, shows the form modally and disposes of it when the dialog closes. The button text
''' comes from PrintHelper with the code "S17", and the tooltip "Certificado" also serves as the
''' long report name. It declares no teaching levels. On each access it builds a new map that sets
''' every ReportDataNeeded value to False. Print(send) stores the flag in _send before running the
''' private Print.
''' </summary>
Public Class S17_X
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _ip As String
    Private _vista As String

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "S17")
        ButtonToolTip = "Certificado"
        SetActionToPrintClick(AddressOf Print)
    End Sub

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

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property


    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(val) = False
            Next

            Return result
        End Get
    End Property

    Private Sub Print()
        Using frm As New JCertificadosSecundarioMassa()

            frm.Populate()

            frm.ShowDialog()
        End Using

    End Sub

End Class
