' Produces a school certificate PDF for the student selected in the session, without an options
' dialog. A click or Print(send) runs Print, which loads the student's certificate data and fills
' in the school's Nome, Concelho and Freguesia from the application settings. It then hands the
' data to a hidden printer control that creates the PDF into _pdf.
Imports Relatorios.Alunos
Imports InovarServices.EnsinoBasico
Imports InovarServices
Imports InovarServices.GLOBAL_

Public Class EB03CAcores
    Inherits ButtonTelerik

    Implements IAmReportButton

#Region " Globals "

    ''' <summary>
    ''' Forwarded to Create; Print(send) sets it for one run only.
    ''' </summary>
    Private _send As Boolean = True
    Private _periodo As Integer
    ''' <summary>
    ''' Bytes returned by the printer's Create, read through the PDF property.
    ''' </summary>
    Private _pdf() As Byte

#End Region

#Region " Construtor "
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB03CA")
        Me.ButtonToolTip = "Imprimir certificado ensino básico."

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#End Region

#Region "IAmReportButton interface"

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            PDF = _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            NomeExtensoRelatorio = Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            NomeReduzidoRelatorio = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        'Somente estava sendo enviado Report sem os dados, adicionei Me.Print() 12/02/2021
        Me.Print()
        ' Restored after the run so a later click, which does not set the flag, sends again.
        _send = True
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() _
    Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) _
    Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            ' All values start False and only Turma is flagged as needed, so no student selection
            ' is declared.
            For Each vEnumCode In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(vEnumCode) = False
            Next
            dict(ReportDataNeeded.Turma) = True
            Return dict
        End Get
    End Property
#End Region

#Region " Métodos Privados "

    Private Sub Print()
        Dim s As New DiplomasService
        Dim cah As New InovarServices.EnsinoBasico.CertificadoAcoresPrintHelper
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim ss As SessionHelper = SessionHelper.GetFromSession
        ' The student comes from the session's Report.FK_Aluno, so the student chosen there
        ' decides whose certificate is printed.
        Dim infoToDiploma As CertificadoInfoAluno = (New DiplomasService).GetInfoToDiploma(ss.Report.FK_Aluno, app.Escola.NomeImpressao)
        '' Adiciona o nome da escola ao objecto diploma
        infoToDiploma.NomeEscola = app.Escola.Nome
        infoToDiploma.ConcelhoEscola = app.Escola.Concelho
        infoToDiploma.FregesiaEscola = app.Escola.Freguesia

        '' Cria o controlador para o print do certificado
        Dim sPrinter As New CertificadoAcoresPrinter(cah, infoToDiploma)
        ' The printer is a hidden control placed in this button's control tree before Create
        ' produces the file named Certificado plus the student ID.
        sPrinter.Visible = False
        '' Adiciona o controlador ao pai
        Me.Controls.Add(sPrinter)
        '' Cria
        _pdf = sPrinter.Create("Certificado" & ss.Report.FK_Aluno & ".pdf", _send)
    End Sub
#End Region

End Class
