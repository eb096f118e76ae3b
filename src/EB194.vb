' Shows the enrolment-renewal requests that were submitted through the consultation service in a
' JListaRenovacoes dialog. If that dialog loads no files, it shows a warning instead. A click and
' the IAmReportButton.Print(send) call both end in the same parameterless Print. NeededData
' reports every ReportDataNeeded value as not needed.
Imports InovarMais.Core.Shared
Imports InovarServices

Public Class EB194
    Inherits ButtonReport
    Implements IAmReportButton, IHaveDadosSensiveis


#Region " Private "

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property
#End Region

#Region " Constructors "

    Public Sub New()

        'Printing button properties
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB194")
        ButtonToolTip = "Pedido(s) de renovação de matrícula submetidos no inovar consulta"
        ' The click is bound to the parameterless Print, so a button click and the interface
        ' Print(send) call run the same dialog flow.
        Me.SetActionToPrintClick(AddressOf Print)

    End Sub

#End Region

#Region " Propriedades "

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, Me.ButtonText)
        End Get
    End Property

#End Region

#Region " Methods "

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim needs As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every member of ReportDataNeeded gets an entry set to False, so a caller finds a key
            ' for each value instead of a missing one.
            For Each x In [Enum].GetValues(GetType(ReportDataNeeded))
                needs(x) = False
            Next
            Return needs
        End Get
    End Property

#End Region

    Private Sub Print()

        Dim wait As New JListaRenovacoes
        ' Populate has to run before NaoTemFicheiros is read, because that check reflects what was
        ' just loaded. When nothing was found, the method returns after the warning and the dialog
        ' never opens.
        wait.Populate()
        If wait.NaoTemFicheiros Then
            MyMsg.W("Não existem documentos para este aluno.")
            Return
        End If
        wait.ShowDialog()

    End Sub

End Class
