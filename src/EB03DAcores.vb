' Produces a school diploma PDF for the student in the session, after a dialog asks about
' ProsseguirEstudos. A click or Print(send) opens the dialog, whose answer reaches
' Print(PrePrintDTO). That overload loads the student's diploma data and stops with a warning when
' there is none or no valid conclusion date. Otherwise it adds the school's details and the yes/no
' answer, and lets a hidden printer control create the PDF into _pdf.
Imports Relatorios.Alunos
Imports InovarServices.EnsinoBasico
Imports InovarServices
Imports InovarServices.GLOBAL_

Public Class EB03DAcores
    Inherits ButtonTelerik

    Implements IAmReportButton

#Region " Globals "

    ''' <summary>
    ''' Forwarded to Create; reset to True each time Print(send) returns.
    ''' </summary>
    Private _send As Boolean = True
    Private _periodo As Integer
    Private _pdf() As Byte

#End Region

#Region " Construtor "

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB03DA")
        Me.ButtonToolTip = "Imprimir diploma ensino básico"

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
            ' Only Turma is flagged as needed; every other ReportDataNeeded value stays False.
            dict(ReportDataNeeded.Turma) = True
            Return dict
        End Get
    End Property
#End Region

#Region " Métodos Privados "
    Private Sub Print()
        ' Print(PrePrintDTO) is bound as the dialog's callback, so the diploma is built only once
        ' the dialog returns its options.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.ProsseguirEstudos)

    End Sub

    Private Sub Print(data As PrePrintDTO)

        Dim s As New DiplomasService
        Dim cah As New InovarServices.EnsinoBasico.DiplomaAcoresPrintHelper
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim ss As SessionHelper = SessionHelper.GetFromSession
        Dim infoToDiploma As CertificadoInfoAluno = (New DiplomasService).GetInfoToDiploma(ss.Report.FK_Aluno, app.Escola.NomeImpressao)

        ' A Nothing result ends the run with a warning and leaves _pdf unchanged.
        If infoToDiploma Is Nothing Then
            MyMsg.W("O Aluno Selecionado não tem habilitações para o 3º Ciclo.")
            Exit Sub
        End If
        'Add for Error Data for Date minium...
        If infoToDiploma.DataConclusao Is Nothing OrElse Not Utils.EData(CStr(infoToDiploma.DataConclusao.Value)) Then
            ' Reached when DataConclusao is empty or its text fails Utils.EData; OrElse ensures
            ' .Value is read only when a value exists.
            MyMsg.W("O Aluno Selecionado não tem data de conclusão do 3º ciclo.")
            Exit Sub
        End If

        '' Adiciona o nome da escola ao objecto diploma
        infoToDiploma.NomeEscola = app.Escola.Nome
        infoToDiploma.ConcelhoEscola = app.Escola.Concelho
        infoToDiploma.FregesiaEscola = app.Escola.Freguesia
        ' Turns the dialog's ProsseguirEstudos tick into the text sim or não that the diploma
        ' carries.
        infoToDiploma.Possibilidade = If(data.ProsseguirEstudos, "sim", "não")
        '' Cria o controlador para o print do diploma
        Dim sPrinter As New DiplomaAcoresPrinter(cah, infoToDiploma)
        ' Hidden control placed in this button's tree before Create writes the file named Diploma
        ' plus the student ID.
        sPrinter.Visible = False
        '' Adiciona o controlador ao pai
        Me.Controls.Add(sPrinter)
        '' create() como argumento deve conter o nome do ficheiro como é apresentado ao utilizador, na acção de "gerar PDF"

        _pdf = sPrinter.Create("Diploma" & ss.Report.FK_Aluno & ".pdf", _send)

    End Sub
#End Region

End Class
