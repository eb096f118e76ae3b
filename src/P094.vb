' A single report button produces the FCT evaluation sheet for the session's class as a Crystal
' Reports export. Print lets users whose E_Administrador flag is true pick the output format in
' JEscolherTipoRelatorioProfissional and sends everyone else straight to PDF; both paths end in
' GeraMapa. GeraMapa queries the sheet rows and fills the report's tables and formula fields. It
' then exports in the chosen format and, depending on _send, downloads the file or publishes it on
' Bus.
Imports Telerik.Reporting.Processing
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports Telerik.Reporting
Imports System.IO
Imports System.Web
Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarServices.CrystalReportsExtensions

Public Class P094
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Sub New(nomeMenu As String, Optional NomeRelatorioAutilizar As String = "P094")

        MyBase.New()

        Me.NomeOriginalBotao = NomeRelatorioAutilizar

        MyBase.ButtonText = New DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeRelatorioAutilizar, NomeRelatorioAutilizar)

        MyBase.ButtonToolTip = "Pauta de avaliação FCT"

        Me.SetActionToPrintClick(New System.Action(AddressOf Print))

    End Sub

    ''' <summary>
    ''' True downloads the file and False publishes it on Bus. Print(send) sets it and the value
    ''' persists between calls, so a later click reuses the last value.
    ''' </summary>
    Private _send As Boolean = True

    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private _pdf As Byte()

#Region "Serviços"

    Private ServicoTurma As New DAL.TurmaService

    Private ServicoCurso As New DAL.CursoService

    Private ServicoFCT As New DAL.FCTService

#End Region

#Region "IAmReport Implementation"

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded key is present; only the class is needed, and the class list is
    ''' explicitly not.
    ''' </summary>
    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each te As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(te) = False
            Next

            dict(ReportDataNeeded.Turma) = True

            dict(ReportDataNeeded.Turmas) = False

            Return dict
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Overloads Sub Print()

        ' Users with E_Administrador choose the format through the dialog, which receives GeraMapa
        ' as its action; all other users get PDF.
        If SessionHelper.GetFromSession.User.E_Administrador Then
            With New JEscolherTipoRelatorioProfissional

                .PodeImprimir = New Action(Of DownloadContentType)(AddressOf GeraMapa)

                .ShowDialog()

            End With
        Else
            GeraMapa(DownloadContentType.Pdf)
        End If

    End Sub

    ''' <summary>
    ''' Queries the sheet using the session's class, the school id and the AnoCurricular123 setting.
    ''' It stops with the cursor reset when no rows come back, and otherwise exports and delivers
    ''' the report.
    ''' </summary>
    Private Sub GeraMapa(_Tipo As DownloadContentType)

        Me.Cursor = Cursors.WaitCursor

        Dim sessao = SessionHelper.GetFromSession
        Dim aplicacao = ApplicationHelper.GetFromApplication()

        Dim _FK_Turma As Integer = sessao.Report.FK_Turma

        Dim DataMapaFCT As DataTable = ServicoFCT.DaPautaAvaliacaoFCT(_FK_Turma, aplicacao.Escola.ID, aplicacao.Config_profissional.AnoCurricular123)

        If DataMapaFCT.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If

        Dim NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(_FK_Turma)
        ' School years and class names for the three columns are read from the first row only, so
        ' these headers reflect that row.
        Dim AnoLectivo1 As String = DataMapaFCT.Rows(0)("AnoLectivo1")
        Dim AnoLectivo2 As String = DataMapaFCT.Rows(0)("AnoLectivo2")
        Dim AnoLectivo3 As String = DataMapaFCT.Rows(0)("AnoLectivo3")
        Dim Turma1 As String = DataMapaFCT.Rows(0)("Turma1")
        Dim Turma2 As String = DataMapaFCT.Rows(0)("Turma2")
        Dim Turma3 As String = DataMapaFCT.Rows(0)("Turma3")

        Using myReportDocument As New P094_FCT_Pauta_Avaliacoes

            myReportDocument.Database.Tables(0).SetDataSource(DataMapaFCT)

            myReportDocument.Subreports(0).Database.Tables(0).SetDataSource(aplicacao.Escola_Profissional.LogotiposRelatoriosDataTable)
            myReportDocument.Subreports(1).Database.Tables(0).SetDataSource(aplicacao.Escola_Profissional.LogotiposRelatoriosDataTable)

            myReportDocument.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(aplicacao.Escola_Profissional.NomeImpressao) + "'"

            myReportDocument.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" + UtilsProfissional.FazTexto(NomeCurso) + "'"

            myReportDocument.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" + ServicoTurma.DaAnoInicioFimCurso(_FK_Turma) + "'"

            ' Each value is wrapped in single quotes so its formula field reads it as a string
            ' literal.
            myReportDocument.DataDefinition.FormulaFields("AnoLectivo1").Text = "'" & AnoLectivo1 & "'"
            myReportDocument.DataDefinition.FormulaFields("AnoLectivo2").Text = "'" & AnoLectivo2 & "'"
            myReportDocument.DataDefinition.FormulaFields("AnoLectivo3").Text = "'" & AnoLectivo3 & "'"

            myReportDocument.DataDefinition.FormulaFields("Turma1").Text = "'" & UtilsProfissional.FazTexto(Turma1) & "'"
            myReportDocument.DataDefinition.FormulaFields("Turma2").Text = "'" & UtilsProfissional.FazTexto(Turma2) & "'"
            myReportDocument.DataDefinition.FormulaFields("Turma3").Text = "'" & UtilsProfissional.FazTexto(Turma3) & "'"

            myReportDocument.DataDefinition.FormulaFields("CargoDireccao").Text = "'" & aplicacao.Escola.TipoOrgaoGestao & "'"

            myReportDocument.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P094'"

            myReportDocument.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" + UtilsProfissional.FazTexto(aplicacao.Config_profissional.LicenciadoNosRelatorios) + "'"

            myReportDocument.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" + (aplicacao.Config_profissional.NomeEmpresaNosRelatorios + "'")
            ' Left unquoted so the formula receives CStr's True or False as a boolean.
            myReportDocument.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = CStr(aplicacao.Config_profissional.MostraLicencaNosRelatorios)

            ' The export format is the chosen content type mapped through ToCrystalFormat.
            Dim strStream As System.IO.Stream = myReportDocument.ExportToStream(_Tipo.ToCrystalFormat)

            Dim ext = ".pdf"

            ' Xls maps to .xls and Doc to .doc, and any other type keeps .pdf; for example, Doc
            ' gives PautaAvaliacaoFCT.doc.
            Select Case _Tipo
                Case DownloadContentType.Xls
                    ext = ".xls"
                Case DownloadContentType.Doc
                    ext = ".doc"
            End Select

            Dim FileName = "PautaAvaliacaoFCT" & ext

            If _send Then

                MyBase.SendFile(strStream, FileName, _Tipo)

            Else

                ' The Bus message carries the session id, the stream converted to bytes, the base
                ' name and the extension as separate values.
                Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(MyBase.SessionId, strStream.ToByteArray(8192), "PautaAvaliacaoFCT", ext, _Tipo))

            End If

        End Using

        Me.Cursor = Cursors.Default

    End Sub

#End Region

End Class
