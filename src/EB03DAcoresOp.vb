' Produces the profissionalizante diploma PDF for the student in the session. A click or
' Print(send) opens a dialog asking about ProsseguirEstudos, and its answer reaches
' Print(PrePrintDTO). That overload loads the student's data through
' GetInfoToDiplomaToProfissionalizante and warns and stops when there is no data or no valid
' conclusion date. Otherwise it adds school details and the answer, and has a hidden printer
' control create the PDF into _pdf. It derives from ButtonReport and declares student data, not a
' class, as needed.
Imports Relatorios.Alunos
Imports InovarServices.EnsinoBasico
Imports InovarServices
Imports InovarServices.GLOBAL_

Public Class EB03DAcoresOp
    Inherits ButtonReport

    Implements IAmReportButton

#Region " Globals "

    ''' <summary>
    ''' Forwarded to Create; Print(send) resets it to True once Print() returns.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf() As Byte

#End Region

#Region " Construtor "

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB03DAO")
        Me.ButtonToolTip = "Imprimir diploma profissionalizante"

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
            For Each vEnumCode In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(vEnumCode) = False
            Next
            ' Aluno and Alunos are flagged as needed and Turma is not, so this button declares a
            ' dependency on student selection only.
            dict(ReportDataNeeded.Aluno) = True
            dict(ReportDataNeeded.Alunos) = True
            Return dict
        End Get
    End Property
#End Region

#Region " Métodos Privados "
    Private Sub Print()
        ' The dialog calls back Print(PrePrintDTO); nothing is loaded or printed until then.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.ProsseguirEstudos)

    End Sub

    Private Sub Print(data As PrePrintDTO)

        Dim s As New DiplomasService
        Dim cah As New InovarServices.EnsinoBasico.DiplomaAcoresPrintHelper
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim ss As SessionHelper = SessionHelper.GetFromSession
        ' Data comes from the profissionalizante lookup for the session's FK_Aluno; a Nothing
        ' result ends the run with a warning below.
        Dim infoToDiploma As CertificadoInfoAluno = (New DiplomasService).GetInfoToDiplomaToProfissionalizante(ss.Report.FK_Aluno, app.Escola.NomeImpressao)

        If infoToDiploma Is Nothing Then
            MyMsg.W("O Aluno selecionado não tem habilitações para o Profissionalizante.")
            Exit Sub
        End If
        'Add for Error Data for Date minium...
        If infoToDiploma.DataConclusao Is Nothing OrElse Not Utils.EData(CStr(infoToDiploma.DataConclusao.Value)) Then
            ' Shown when DataConclusao has no value or fails Utils.EData; OrElse keeps .Value from
            ' being read when it is empty.
            MyMsg.W("O Aluno selecionado não tem data de conclusão preenchida.")
            Exit Sub
        End If

        '' Adiciona o nome da escola ao objecto diploma
        infoToDiploma.NomeEscola = app.Escola.Nome
        infoToDiploma.ConcelhoEscola = app.Escola.Concelho
        infoToDiploma.FregesiaEscola = app.Escola.Freguesia
        ' The sim or não on the diploma follows the dialog's ProsseguirEstudos choice.
        infoToDiploma.Possibilidade = If(data.ProsseguirEstudos, "sim", "não")
        '' Cria o controlador para o print do diploma
        Dim sPrinter As New DiplomaAcoresPrinter(cah, infoToDiploma)
        ' Kept hidden and placed in this button's control tree before Create produces the file
        ' named Diploma plus the student ID.
        sPrinter.Visible = False
        '' Adiciona o controlador ao pai
        Me.Controls.Add(sPrinter)
        '' create() como argumento deve conter o nome do ficheiro como é apresentado ao utilizador, na acção de "gerar PDF"

        _pdf = sPrinter.Create("Diploma" & ss.Report.FK_Aluno & ".pdf", _send)

    End Sub
#End Region

End Class
