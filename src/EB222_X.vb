' Report button for the 3º Ciclo certificate: both a click and a Print(send) call open the
' JCertificadosBasicoMassa dialog, which handles the printing, while the button declares no
' teaching levels and no needed session data.
Imports InovarServices.EnsinoBasico

Partial Public Class EB222_X
    Implements IAmReportButton
    Implements IHaveDadosSensiveis


    Sub New() 
        ' The label is derived by PrintHelper from ToString and the code "EB222";
        ' NomeReduzidoRelatorio passes it through the same helper again.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB222")
        ButtonToolTip = "Certificado (3º Ciclo)"

        Me.SetActionToPrintClick(AddressOf Print)

        _idsAlunos = New List(Of Integer)
    End Sub


#Region "PRIVATE Variables"
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _idsAlunos As New List(Of Integer)
#End Region

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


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
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Returns an empty array rather than Nothing, so callers iterating the levels see no entries.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property


    ''' <summary>
    ''' All entries are False, so nothing needs to be selected before printing.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each l As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                r(l) = False
            Next

            Return r
        End Get
    End Property

    Private Sub Print()
        ' Populate fills the form before the modal ShowDialog, and Using disposes it when the
        ' dialog closes.
        Using frm As New JCertificadosBasicoMassa()
            frm.Populate()
            frm.ShowDialog()
        End Using
    End Sub


End Class
