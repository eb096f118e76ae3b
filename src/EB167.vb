' Builds a Crystal report that lists students with modules in arrears per subject, for the
' enrolments selected in the session, and exposes it as a report button. A click runs the
' parameterless Print, which checks that a student or enrolment is selected and then opens the
' pre-print dialog. The dialog's choice comes back to Print(conf), which runs Generate on an
' ASyncTask and then SendReport. Generate adds a page to the button's output, and SendReport
' publishes it and stores the bytes in _pdf for the PDF property.
Imports InovarMais.Reporting
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarDestaques.FB
Imports InovarDestaques.FB.FBView
Imports MembershipRolesProfiles.RGPD
Imports InovarServices.EnsinoBasico
Imports InovarServices
Imports InovarMais.Core.Shared
Imports Relatorios.Alunos
Imports i9.Services
Imports InovarAlunos.Relatorios.Crystal
Imports InovarServices.CrystalReportsExtensions
Imports InovarMais.Core.Web
Imports InovarSisoDal
Imports InovarMais.Reporting.EnsinoBasico

#Region "Alunos"

Public Class EB167
    Inherits ButtonReport
    Implements IAmReportButton

#Region " Constructors "

    Public Sub New()
        MyBase.New()

        ' The button label comes from PrintHelper with "EB167" as the base name, and
        ' NomeReduzidoRelatorio passes this label through the same helper again.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB167")
        Me.ButtonToolTip = "Relação de Alunos com Módulos em Atraso/por Disciplina"
        Me.SetActionToPrintClick(AddressOf Print)

    End Sub
#End Region

#Region " I am Report Button "

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Defaults to True, so a plain button click publishes with send enabled. Only Print(send)
    ''' changes it, and SendReport reads it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.OGB, NivelEnsino.OᶉGB}
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret = New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value gets a False entry first, so callers can index any key
            ' without a missing-key error. Only Aluno and Alunos are then switched on.
            For Each value In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(value) = False
            Next
            ret(ReportDataNeeded.Aluno) = True
            ret(ReportDataNeeded.Alunos) = True
            Return ret
        End Get
    End Property

#End Region

#Region " Print "

    Private Sub Print()
        Bus.Publish(New EnsinoBasico.Msg.ClicouNumaImpressao(Me.SessionId))
        Dim session As SessionHelper = SessionHelper.GetFromSession()
        ' The warning appears only when both checks hold: a selected student or at least one
        ' enrolment is enough to go on.
        If session.Report.FK_Aluno = 0 AndAlso session.Report.Matriculas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If
        PrePrint.Open(New Action(Of PrePrintDTO)(AddressOf Print), PrePrint.Opcao.PDF_DOC)
    End Sub

    Private Sub Print(conf As PrePrintDTO)
        Dim stuffToPass As New MyData With {
            .Conf = conf
        }
        Dim async As New ASyncTask
        async.Run(AddressOf Generate, stuffToPass, AddressOf SendReport, conf)
    End Sub

    Private Class MyData
        Inherits DTOReport

        Public Property Conf As PrePrintDTO
    End Class

    Private Sub Generate(data As MyData)
        Dim txMapas = New InovarServices.EnsinoBasico.Impressao.EB167
        Dim ts = New InovarServices.EnsinoBasico.TurmaService
        Dim ms = New InovarServices.EnsinoBasico.MatriculaService
        Dim tsNovoLayout = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        ' The class and its year flag come only from the first selected enrolment, so every listed
        ' enrolment is headed with that one class name.
        Dim pkTurma = ms.Get_PKTurma(data.MySession.Report.Matriculas.FirstOrDefault().Key)
        ' Only the entry for NivelEnsino.OᶉGB is taken from the result and passed to Listar.
        Dim temAno = tsNovoLayout.VerificaAnoTurmaPelaTurma(pkTurma)(NivelEnsino.OᶉGB)
        Dim nomeTurma = ts.DaNomeTurmaComAno(pkTurma)

        Using report As New EB167_Relacao_Alunos_com_Modulos_Atraso
            data.FillHeader(report.Subreports(0))
            Using table = txMapas.Listar(data.MySession.Report.Matriculas.Keys, temAno)
                ' With no rows the method returns before the formulas, the footer and AddPage, so
                ' that run adds no page. The Using blocks still dispose table and report.
                If table.Rows.Count = 0 Then
                    Return
                End If
                report.Database.Tables(0).SetDataSource(table)
            End Using

            report.SetFormula("AnoLectivo", data.MySession.AnoLectivo.Texto)
            report.SetFormula("NomeTurma", nomeTurma)

            data.FillFooter(report.Subreports(1), Me.NomeReduzidoRelatorio)

            ' AddPage runs inside the Using while report is still undisposed.
            Me.AddPage(report, data.Conf.Formato)
        End Using
    End Sub

    Private Sub SendReport(conf As PrePrintDTO)
        ' The bytes returned by Publish are what the PDF property later exposes.
        _pdf = Me.Publish(_send, conf, False)
    End Sub

#End Region

End Class

#End Region
