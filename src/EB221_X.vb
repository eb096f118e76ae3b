' Report button for the 3º Ciclo diploma: it declares the CicloEspecial teaching level and needs
' no session data, and both a click and a Print(send) call open the JDiplomasBasicoMassa dialog,
' which drives the batch printing itself.
Imports InovarMais.Core
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles
Imports MembershipRolesProfiles.RGPD
Imports InovarDal.DAO
Imports InovarDal.DB
Imports MembershipRolesProfiles.DTO

Partial Public Class EB221_X
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    Sub New() 
        ' The label is derived by PrintHelper from ToString and the code "EB221", and
        ' NomeReduzidoRelatorio passes this text through the same helper again.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB221")
        Me.ButtonToolTip = "Diploma (3º Ciclo)"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub


#Region "PRIVATE Variables"
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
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

    ''' <summary>
    ''' Records the send flag, then opens the same dialog a click opens; the flag is not handed to
    ''' the dialog.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub


    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.CicloEspecial}
        End Get
    End Property


    ''' <summary>
    ''' Every entry is False, so no teacher, discipline or other selection is required before
    ''' printing.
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
        ' Populate fills the form before the modal ShowDialog, and Using disposes it once the
        ' dialog closes.
        Using frm As New JDiplomasBasicoMassa()
            frm.Populate()
            frm.ShowDialog()
        End Using
    End Sub


End Class
