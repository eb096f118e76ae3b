' Builds a report of completed and overdue modules for one professional-level class and delivers
' it as a PDF or a spreadsheet. A click runs Print, which opens the options dialog and gives it
' ImprimeMapa as a callback. ImprimeMapa resolves the class, collects the subject keys for one
' year or for the course's set of classes, gets the rows from the printing service and fills a
' Crystal report. GetMediaDisciplina computes the weighted average shown under each subject
' column. The _send flag, set by Print(send) before the dialog opens, decides whether the file
' goes straight to the user or is published on the bus.
Imports InovarProfissionalDAL
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarServices.EnsinoBasico
Imports InovarServices.CrystalReportsExtensions
Imports InovarMais.Core
Imports Gizmox.WebGUI.Forms

Public Class P016
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True by default, so a normal button click sends the exported file to the user; Print(send)
    ''' can switch it so the bytes are published as a message instead.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf() As Byte
    ''' <summary>
    ''' Chooses where ImprimeMapa gets the class id: the report record in the session when True,
    ''' otherwise the class for the current school year.
    ''' </summary>
    Private _VeioDoMenuRelatorios As Boolean = False

    Private ReadOnly ServicoImpressoes As New DAL.ImpressoesService
    Private ReadOnly ServicoTurma As New DAL.TurmaService
    Private ReadOnly ServicoCurso As New DAL.CursoService

    Sub New(nomeMenu As String, VeioDoMenuRelatorios As Boolean)
        MyBase.New()
        NomeOriginalBotao = "P016"
        ButtonText = New DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P016")
        ButtonToolTip = "Relação de Módulos Concluídos/Em Atraso"
        _VeioDoMenuRelatorios = VeioDoMenuRelatorios
        SetActionToPrintClick(Sub() Print())
    End Sub

    ''' <summary>
    ''' The mode is stored before the dialog opens because the dialog callback reads _send only when
    ''' the user confirms.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Only Turma is set to True; every other ReportDataNeeded value is still added as False, so
    ''' callers find a key for each enum member.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each r In [Enum].GetValues(GetType(ReportDataNeeded))
                d(r) = False
            Next

            d(ReportDataNeeded.Turma) = True

            Return d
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

    ''' <summary>
    ''' The dialog calls ImprimeMapa through the PodeImprimir delegate with the user's three
    ''' choices; nothing is printed unless the dialog invokes it.
    ''' </summary>
    Private Sub Print()
        Dim frm As New JEscolherDadosP016
        frm.PodeImprimir = AddressOf ImprimeMapa
        frm.ShowDialog()
    End Sub

    Private Sub ImprimeMapa(SoAlunosSituacaoX As Boolean, SoCorrenteAno As Boolean, ImpExcel As Boolean)
        Dim DT As New DataTable
        Dim ListaChavesMediasCursoSelecionado As List(Of String)

        Dim Sessao As SessionHelper = SessionHelper.GetFromSession
        Dim App As ApplicationHelper = ApplicationHelper.GetFromApplication

        ' The wait cursor set here must be reset on every exit, so the early return for a missing
        ' class restores it before warning.
        Cursor = Cursors.WaitCursor
        Dim IDTurma As Integer = 0

        If _VeioDoMenuRelatorios Then
            IDTurma = SessionHelper.GetFromSession.Report.FK_Turma
        Else
            IDTurma = Sessao.ReportProfissional.GetIdTurmaPeloAnoLetivo(Sessao.AnoLectivoProfissional.AnoLectivoTexto)
        End If

        ' Zero means no class was resolved, so the method stops before running any query.
        If IDTurma = 0 Then
            Cursor = Cursors.Default
            MyMsg.W("Não indicou a turma.")
            Return
        End If

        Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(IDTurma, App.Config_profissional.AnoCurricular123)
        Dim ListaTurmas As New List(Of Integer)

        ' With SoCorrenteAno only the selected class is used; otherwise the service returns the
        ' list of classes of the course for this class and school.
        If SoCorrenteAno Then
            ListaTurmas.Add(IDTurma)
        Else
            ListaTurmas = ServicoTurma.DaLista3TurmasCurso(IDTurma, App.Escola.ID)
        End If

        ' Each key is a "#"-separated string: field 0 is parsed as an integer and field 1 is
        ' printed as the subject name in the header.
        ListaChavesMediasCursoSelecionado = ServicoTurma.DaListaDisciplinasTurma3Anos(ListaTurmas, False)

        ' When CheckFCTComUFCDs is False, the first key whose leading field is 323 is removed;
        ' Exit For stops the loop right after RemoveAt, so the shifted indices are never read.
        If Not (New DAL.FCTService()).CheckFCTComUFCDs(IDTurma) Then
            For ii = 0 To ListaChavesMediasCursoSelecionado.Count - 1
                Dim LCH() As String = Split(ListaChavesMediasCursoSelecionado(ii), "#")
                If CInt(LCH(0)) = 323 Then
                    ListaChavesMediasCursoSelecionado.RemoveAt(ii)
                    Exit For
                End If
            Next
        End If

        ' Both the key list and the class list go to the query, and the slot loop below expects
        ' column set i of DT to match key i-1.
        DT = ServicoImpressoes.ImprimirRelacaoModulosConcluidosAtraso(IDTurma, ListaTurmas, ListaChavesMediasCursoSelecionado, App.Escola.ID, App.Config_profissional.ConfigOrdemNAturalModulos, SoAlunosSituacaoX, SoCorrenteAno, 0)

        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        ' Using disposes the report document after it has been exported.
        Using F_Report As New P016_Relacao_Modulos_Atraso
            'Preenchimento dos dados na capa
            F_Report.Database.Tables(0).SetDataSource(DT)
            F_Report.Subreports(0).Database.Tables(0).SetDataSource(App.Escola_Profissional.LogotiposRelatoriosDataTable)
            F_Report.Subreports(1).Database.Tables(0).SetDataSource(App.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' Formula text is wrapped in single quotes to form a Crystal string literal, and
            ' FazTexto is applied to each text value before it is quoted.
            F_Report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(App.Escola_Profissional.NomeImpressao) & "'"
            F_Report.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"

            F_Report.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"

            F_Report.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
            F_Report.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & Sessao.AnoLectivoProfissional.AnoLectivoTexto & "'"
            ' A Boolean is assigned to a text property, so VB converts it to "True" or "False";
            ' MostraLicenciamento below works the same way.
            F_Report.DataDefinition.FormulaFields("RelatorioExcel").Text = ImpExcel

            ' The layout has sixteen subject slots. Keys beyond the sixteenth are not shown, and
            ' unused slots get the empty literal ''. For example, with 10 keys, Disc1–Disc10 get
            ' names and averages and Disc11–Disc16 are left blank.
            For N_Modulos = 1 To 16
                If N_Modulos <= ListaChavesMediasCursoSelecionado.Count Then
                    Dim LC() As String = Split(ListaChavesMediasCursoSelecionado(N_Modulos - 1), "#")
                    F_Report.DataDefinition.FormulaFields("Disc" & N_Modulos).Text = "'" & UtilsProfissional.FazTexto(LC(1)) & "'"
                    F_Report.DataDefinition.FormulaFields("MediaDisc" & N_Modulos).Text = "'" & GetMediaDisciplina(DT, N_Modulos) & "'"
                Else
                    F_Report.DataDefinition.FormulaFields("Disc" & N_Modulos).Text = "''"
                    F_Report.DataDefinition.FormulaFields("MediaDisc" & N_Modulos).Text = "''"
                End If
            Next

            F_Report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P016'"
            F_Report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) & "'"
            F_Report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(App.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            F_Report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = App.Config_profissional.MostraLicencaNosRelatorios

            ' When _send is set, the stream goes to SendFile. Otherwise the bytes are published in
            ' an ImprimeRelatorio message for this session, with a base file name and extension.
            If _send Then
                If ImpExcel Then
                    Me.SendFile(F_Report.ExportToStream(DownloadContentType.xlsx.ToCrystalFormat()), "Modulos_Atraso_Turma.xls", DownloadContentType.xlsx)
                Else
                    Me.SendFile(F_Report.ExportToStream(DownloadContentType.pdf.ToCrystalFormat()), "Modulos_Atraso_Turma.pdf", DownloadContentType.pdf)
                End If
            Else
                If ImpExcel Then
                    Bus.Publish(New Msg.ImprimeRelatorio(SessionId, F_Report.ExportToStream(ExportFormatType.Excel).ToByteArray(8192), "Modulos_Atraso_Turma", ".xls", DownloadContentType.xlsx))
                Else
                    Bus.Publish(New Msg.ImprimeRelatorio(SessionId, F_Report.ExportToStream(ExportFormatType.PortableDocFormat).ToByteArray(8192), "Modulos_Atraso_Turma", ".pdf", DownloadContentType.pdf))
                End If
            End If
        End Using

        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Returns the average for slot i over all rows, weighting each row's MSAi by its Ci. For
    ''' example, rows (C=10, MSA=14) and (C=30, MSA=12) give (140+360)/40 = 12.5. Missing values
    ''' count as 0 through Try. If any row has "n/a" in Mi, the method returns "n/a" at once.
    ''' </summary>
    Private Function GetMediaDisciplina(DT As DataTable, i As Integer) As String
        Dim Media As Double = 0
        Dim NTotalAulas As Integer = 0
        Dim SomaMediasPonderadas As Double = 0

        For Each R As DataRow In DT.Rows
            Dim TCi As String = "C" & i
            Dim MSAi As String = "MSA" & i
            Dim MRi As String = "M" & i

            If R.Try(Of String)(MRi, "") = "n/a" Then
                Return "n/a"
            End If

            Dim NAulas As Integer = R.Try(Of Integer)(TCi, 0)
            NTotalAulas += NAulas

            SomaMediasPonderadas += NAulas * R.Try(Of Double)(MSAi, 0)
        Next

        ' A nonzero total converts to True. With a total weight of zero the division is skipped,
        ' and the method returns 0 rounded to two places.
        If NTotalAulas Then
            Media = SomaMediasPonderadas / NTotalAulas
        End If

        Return DAL.UtilService.Arredonda(Media, 2)
    End Function
End Class
