' Two report buttons for professional courses, each wired in its constructor to run Print on a
' click. P097 reads the class, teacher and PAP enrolment from the session. It then exports one
' Crystal Reports PDF of PAP summaries for the whole class or, when configured per student, opens
' a student chooser whose callback makes one PDF per student and merges them. P098 collects the
' selected classes and asks for a date interval inside the school year. For each class it adds a
' Telerik report page with per-offer totals and publishes all pages as one PDF. In both classes
' Print must run first, because it fills the state that the dialog callbacks read later.
Imports System.Collections.Generic
Imports InovarMais.Core.Collections
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

Imports InovarServices.ApplicationServices.Common
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Shared
Imports Gizmox.WebGUI.Forms

Imports Telerik.Reporting

''' <summary>
''' Print stores session values in private fields, and Imprimir and GeraRelatorio read them later,
''' so those callbacks depend on an earlier Print call on the same instance.
''' </summary>
Public Class P097
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()

    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoFCT As New InovarProfissionalDAL.DAL.FCTService

    Private _IDTurma As Int32 = 0
    Private _IDProfessor As Int32 = 0
    Private _NomeProfessor As String = ""
    Private _NomeCurso As String = ""
    Private _AnoInicioFimTurma As String = ""

    ''' <summary>
    ''' Enrolment selected in the session, captured at Print time; Imprimir uses it when a single
    ''' student is requested and warns when it is Nothing.
    ''' </summary>
    Private _DTOMatriculaPAP As InovarProfissionalDAL.DALDTOs.DTOAlunosPAP = Nothing

    Public Sub New(ByVal nomeMenu As String, Optional ByVal NomeRelatorioAutilizar As String = "P097")
        MyBase.New()

        NomeOriginalBotao = NomeRelatorioAutilizar
        ' The school service builds the button text from the menu name and the report code; the
        ' code is passed twice, once as the report name and once as the last argument.
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeRelatorioAutilizar, NomeRelatorioAutilizar)
        ButtonToolTip = "Sumários PAP"

        ' A click on the button runs the parameterless Print below.
        SetActionToPrintClick(AddressOf Print)
    End Sub


    ''' <summary>
    ''' Interface entry point: stores the send flag, then runs the same flow as a click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return MyBase.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return MyBase.ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)

            ' Every enum value is mapped to False, so this report asks the caller for no extra
            ' data; the loop variable is typed Int32, so each enum value is converted to Int32
            ' before being cast back.
            For Each value As Int32 In [Enum].GetValues(GetType(ReportDataNeeded))
                Dim rdn As ReportDataNeeded = CType(value, ReportDataNeeded)
                res(rdn) = False
            Next

            Return res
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

    Private Sub Print()
        Cursor = Cursors.WaitCursor
        Dim sessao As SessionHelper = SessionHelper.GetFromSession
        Dim APP As ApplicationHelper = ApplicationHelper.GetFromApplication()

        ' These fields feed the formula fields and queries used later, including from the dialog
        ' callback, so they must be set before the dialog opens.
        _IDTurma = sessao.Report.FK_Turma
        _IDProfessor = sessao.Report.FK_Professor
        _NomeProfessor = sessao.Report.Nome_Professor
        _NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)
        _AnoInicioFimTurma = ServicoTurma.DaAnoInicioFimCurso(_IDTurma)

        _DTOMatriculaPAP = sessao.ReportProfissional.Reporting_MatriculaAlunoPAP_MenuSumarios

        ' With per-student summaries configured, the chooser calls Imprimir with the user's
        ' choice; leaving right after ShowDialog hands all printing to that callback.
        If APP.Config_profissional.SumariosPAPPorAluno Then
            Dim FJE As New JEscolherAluno_Todos_SeleccionadoProfissional With {.PodeImprimir = AddressOf Imprimir}
            FJE.PopulateForm("Aluno Selecionado", "Todos os Alunos", False, False, False)

            FJE.ShowDialog()
            Exit Sub
        Else
            Cursor = Cursors.WaitCursor
            ' Enrolment id 0 with False is the class-wide query, unlike the per-student call in
            ' Imprimir that passes a real enrolment id and True; the single PDF gets an empty
            ' student label.
            Dim DTSumarios As DataTable = ServicoFCT.DaSumariosPAP(0, _IDTurma, _IDProfessor, False)

            ' Each early exit resets the cursor first, because it was set to the wait cursor at
            ' the start.
            If DTSumarios.Rows.Count = 0 Then
                Cursor = Cursors.Default
                MyMsg.W("Não existem dados para imprimir.", "Impressões")
                Exit Sub
            End If

            SendFile(GeraRelatorio(DTSumarios, ""), "SumariosPAP.pdf", DownloadContentType.Pdf)

            Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Builds the list of enrolments to print, makes one PDF for each enrolment that has summary
    ''' rows and merges them into one download.
    ''' </summary>
    Private Sub Imprimir(ByVal TodosAlunos As Boolean, ImpWord As Boolean, ImpExcel As Boolean, AssinaturaServicosAdministracaoEscolar As Boolean, nomeReduzido As Boolean)
        Cursor = Cursors.WaitCursor

        Dim ListaPDFS As New List(Of System.IO.Stream)
        Dim ListaMatriculasPAP As New List(Of InovarProfissionalDAL.DALDTOs.DTOAlunosPAP)

        If TodosAlunos Then
            Dim servicoTurmaWEB As New InovarProfissionalDAL.DAL.TurmaWebService
            Dim sessao As SessionHelper = SessionHelper.GetFromSession

            ' All students come from the session list and are sorted by Nome, so the merged PDF
            ' follows alphabetical order.
            For Each a In (From x In sessao.ReportProfissional.Reporting_ListaMatriculaAlunoPAP_MenuSumarios Order By x.Nome)
                ListaMatriculasPAP.Add(a)
            Next
        Else
            If _DTOMatriculaPAP Is Nothing Then
                Cursor = Cursors.Default
                MyMsg.W("Não indicou o(a) aluno(a).", "Impressões")
                Exit Sub
            Else
                ListaMatriculasPAP.Add(_DTOMatriculaPAP)
            End If
        End If


        For Each itm As InovarProfissionalDAL.DALDTOs.DTOAlunosPAP In ListaMatriculasPAP
            Dim DTSumarios As DataTable = ServicoFCT.DaSumariosPAP(itm.PK_MatriculaAlunoPAP, _IDTurma, _IDProfessor, True)

            ' Students with no summary rows are skipped without a message; the warning appears
            ' only when no student produced a PDF. Example: three students, one without rows, give
            ' a merged PDF with two sections.
            If DTSumarios.Rows.Count = 0 Then
                Continue For
            Else
                ' Label for the report's Aluno field: process 1234 and name N give "1234 » N".
                Dim _AlunoNomeComProcesso As String = CStr(itm.Processo) & " » " & itm.Nome
                ListaPDFS.Add(GeraRelatorio(DTSumarios, _AlunoNomeComProcesso))
            End If
        Next

        If ListaPDFS.Count = 0 Then
            Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        Else
            ' All per-student streams are joined into one PDF and sent under a fixed file name.
            SendFile(Utils.JuntarVariosPDFsNumSo(Me, ListaPDFS, False), "SumariosPAP.pdf", DownloadContentType.Pdf)
        End If

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills one Crystal report with the summary rows, logo tables and formula values and exports
    ''' it as a PDF stream; the Using block disposes the report once the stream is returned.
    ''' </summary>
    Private Function GeraRelatorio(DT As DataTable, Aluno As String) As System.IO.Stream
        Dim APP As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Using Cryst As New P097_FCT_AcompanhamentoPAF
            ' The main table gets the summary rows; both subreports get the same logos table.
            Cryst.Database.Tables(0).SetDataSource(DT)
            Cryst.Subreports(0).Database.Tables(0).SetDataSource(APP.Escola_Profissional.LogotiposRelatoriosDataTable)
            Cryst.Subreports(1).Database.Tables(0).SetDataSource(APP.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' String formula values are wrapped in single quotes so the report reads them as
            ' string literals; some pass through FazTexto first.
            Cryst.Subreports(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(APP.Escola_Profissional.NomeImpressao) & "'"
            Cryst.Subreports(0).DataDefinition.FormulaFields.Item("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(_NomeCurso) & "'"
            Cryst.Subreports(0).DataDefinition.FormulaFields.Item("AnoInicioFim").Text = "'" & _AnoInicioFimTurma & "'"

            Cryst.DataDefinition.FormulaFields.Item("Docente").Text = "'" & _NomeProfessor & "'"
            Cryst.DataDefinition.FormulaFields.Item("Aluno").Text = "'" & Aluno & "'"

            Cryst.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P097'"
            Cryst.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(APP.Config_profissional.LicenciadoNosRelatorios) & "'"
            Cryst.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & APP.Config_profissional.NomeEmpresaNosRelatorios & "'"
            ' This value gets no quotes; concatenating "" only turns it into text, so the formula
            ' receives a bare value instead of a string literal.
            Cryst.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = APP.Config_profissional.MostraLicencaNosRelatorios & ""

            Return Cryst.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
        End Using
    End Function

End Class


''' <summary>
''' P098 turns the session's class selection into a list of ids in Print, asks for a date interval,
''' and in ImprimeMapa_V2 builds one page per class before publishing them together.
''' </summary>
Public Class P098
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()

    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService

#Disable Warning BC42105 ' A função não devolve um valor em todos os percursos possíveis em código
    ''' <summary>
    ''' The session is fetched once, when the button is created, and reused in Print; the other
    ''' methods call GetFromSession again.
    ''' </summary>
    Private _session As SessionHelper = SessionHelper.GetFromSession()
#Enable Warning BC42105 ' A função não devolve um valor em todos os percursos possíveis em código

    ''' <summary>
    ''' Distinct class ids to print; rebuilt on every Print and read by ImprimeMapa_V2.
    ''' </summary>
    Private _Turmas As New List(Of Int32)

    Public Sub New(ByVal nomeMenu As String)
        MyBase.New()

        NomeOriginalBotao = "P098"
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P098")
        ButtonToolTip = "Volume de formação da turma"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send

        Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return MyBase.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return MyBase.ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each value As Int32 In [Enum].GetValues(GetType(ReportDataNeeded))
                Dim rdn As ReportDataNeeded = CType(value, ReportDataNeeded)
                res(rdn) = False
            Next

            ' Only Turma and Turmas are requested from the caller; every other enum value stays
            ' False.
            res(ReportDataNeeded.Turma) = True
            res(ReportDataNeeded.Turmas) = True

            Return res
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

    Private Sub Print()
        Dim anoLectivoProfissional = SessionHelper.GetFromSession.AnoLectivoProfissional

        ' Reset so that a repeated print does not keep classes from the previous run.
        _Turmas = New List(Of Integer)

        ' With no class list chosen, the current class (when FK_Turma is not 0) is added to the
        ' session's own list, so it stays there afterwards; with an empty list and FK_Turma 0,
        ' _Turmas stays empty and nothing is printed.
        If _session.Report.Turmas.Count = 0 Then
            If _session.Report.FK_Turma <> 0 Then
                _session.Report.Turmas.Add(_session.Report.FK_Turma, _session.Report.Nome_Turma)
            End If
        End If

        ' Keys are class ids; the Contains check keeps each id once.
        For Each kvp As KeyValuePair(Of Int32, String) In _session.Report.Turmas
            Dim FK_Modelo As Int32 = kvp.Key
            If Not _Turmas.Contains(FK_Modelo) Then _Turmas.Add(FK_Modelo)
        Next


        ' The allowed dates cover the school year that starts in AnoLectivoInteiro: for 2023 the
        ' range is 01-09-2023 to 31-08-2024. On confirmation the dialog calls ImprimeMapa.
        Dim FJE As New JEscolherIntervaloDatasProfissional With {.validaIntervaloDatas = True, _
                                                                 .Data_Minima = CDateMinha("01-09-" & anoLectivoProfissional.AnoLectivoInteiro), _
                                                                  .Data_Maxima = CDateMinha("31-08-" & (anoLectivoProfissional.AnoLectivoInteiro + 1)), _
                                                                 .PodeImprimir = AddressOf ImprimeMapa}
        FJE.ShowDialog()
    End Sub

    ''' <summary>
    ''' Matches the dialog's callback signature and forwards the first five arguments.
    ''' </summary>
    Private Sub ImprimeMapa(ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal ImpWord As Boolean, ByVal MostraDataImpressao As Boolean, ByVal AlunosPorNumeroProcesso As Boolean, ByVal TodasDisciplinasDoCurso As Boolean)
        ImprimeMapa_V2(DataInicio, DataFim, ImpWord, MostraDataImpressao, AlunosPorNumeroProcesso)
    End Sub

    ''' <summary>
    ''' For each selected class, it queries the rows, totals them, builds one report page and adds
    ''' it; after the loop all pages are published once, and the result is kept in _pdf.
    ''' </summary>
    Private Sub ImprimeMapa_V2(ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal ImpWord As Boolean, ByVal MostraDataImpressao As Boolean, ByVal AlunosPorNumeroProcesso As Boolean)
        Cursor = Cursors.WaitCursor
        Dim APP As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Dim sessao As SessionHelper = SessionHelper.GetFromSession

        For Each FK_Turma In _Turmas
            ' This setting chooses between hours and lesson units; it also sets ValoresEmTempos
            ' and how the totals are rounded.
            Dim MostraHorasEmVez_Tempos = APP.Config_profissional.SumariosPorHoraInicioFim
            Dim TurmaAtual As New InovarProfissionalDAL.DAL.Turma(FK_Turma)
            Dim NomeDirectorTurma As String = ""
            If TurmaAtual.Fk_ProfessorDirectorTurmaHasValue Then
                Dim Professor As New InovarProfissionalDAL.DALIDENT.Professor(TurmaAtual.Fk_ProfessorDirectorCurso)
                If Not Professor.IsNew Then NomeDirectorTurma = Professor.Nome
            End If

            Dim DTImpressao As DataTable = ServicoImpressoes.ImprimirMapa098(FK_Turma, _
                                                                             UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo(), _
                                                                             DataInicio, _
                                                                             DataFim, _
                                                                             MostraHorasEmVez_Tempos)

            ' A class with no rows shows the warning and leaves the whole method, so later classes
            ' are not processed and PublishWithFileName is not reached.
            If DTImpressao.Rows.Count = 0 Then
                Cursor = Cursors.Default
                MyMsg.W("Não existem dados para imprimir.", "Impressões")
                Exit Sub
            End If

            Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(FK_Turma)
            Dim anoLectivoInteiro As Int32 = sessao.AnoLectivoProfissional.AnoLectivoInteiro

            Dim sum_NumHorasAnoLectivo As Double = 0
            Dim sum_TemposAnoLectivo As Double = 0
            Dim sum_TemposLeccionados As Double = 0
            Dim sum_TemposEmFalta As Double = 0
            Dim ofertasColectadas = New List(Of Integer)

            For Each DR As DataRow In DTImpressao.Rows
                Dim IDOfertaCurr As Int32 = DataRows.Try(DR, "IDOfertaCurr", 0)

                ' Before 2024, TemposEmFalta is summed over every row; from 2024 it is summed only
                ' on the first row of each offer, inside the check below.
                If anoLectivoInteiro < 2024 Then
                    sum_TemposEmFalta += DataRows.Try(DR, "TemposEmFalta", 0.0)
                End If

                ' Lessons taught are counted only for rows with a positive offer id; rows with 0
                ' (which is also the default when the value is missing) or with negative ids add
                ' nothing.
                If IDOfertaCurr > 0 Then
                    sum_TemposLeccionados += DataRows.Try(DR, "TemposLeccionados", 0.0)
                End If

                ' An offer counts once whether it appears as its id or as the negative of it: rows
                ' with ids 5, 5 and -5, each with NumHorasAnoLectivo 30, add 30 and not 90. Id 0
                ' is also collected on its first occurrence.
                If Not ofertasColectadas.Contains(IDOfertaCurr) AndAlso Not ofertasColectadas.Contains(-1 * IDOfertaCurr) Then
                    ofertasColectadas.Add(IDOfertaCurr)

                    sum_NumHorasAnoLectivo += DataRows.Try(DR, "NumHorasAnoLectivo", 0.0)
                    sum_TemposAnoLectivo += DataRows.Try(DR, "TemposAnoLectivo", 0.0)

                    If anoLectivoInteiro >= 2024 Then
                        sum_TemposEmFalta += DataRows.Try(DR, "TemposEmFalta", 0.0)
                    End If
                End If
            Next

            ' The builder carries the page-level values; the rows are passed separately through
            ' AddRows.
            Dim oConstrutor As New Relatorios.Profissional.P098.Construtor
            oConstrutor.NomeTurma = ServicoTurma.DaNomeDaTurma(FK_Turma, APP.Config_profissional.AnoCurricular123)
            oConstrutor.AnoLetivo = sessao.AnoLectivoProfissional.AnoLectivoTexto
            oConstrutor.DataDeXaY = ("De " & DataInicio.To_ddmmyyyy_ZeroPadded & " Até " & DataFim.To_ddmmyyyy_ZeroPadded) & ""

            oConstrutor.EscolaLicenciada = APP.Config_profissional.LicenciadoNosRelatorios
            oConstrutor.Empresa = APP.Config_profissional.NomeEmpresaNosRelatorios
            oConstrutor.MostraLicenciamento = APP.Config_profissional.MostraLicencaNosRelatorios

            ' The printed document date is the end of the chosen interval.
            oConstrutor.Data = DataFim.To_ddmmyyyy_ZeroPadded

            oConstrutor.DiretorCurso = NomeDirectorTurma

            oConstrutor.IDRelatorio = "Mod. P098"
            oConstrutor.ValoresEmTempos = Not MostraHorasEmVez_Tempos

            Dim ListaHashs As New List(Of Relatorios.Profissional.P098.Formula.VolumeFormacaoPTurma)
            ' Rows are copied one to one, without the per-offer check used for the totals, so the
            ' printed totals can differ from a plain sum of the printed column.
            For Each DR As DataRow In DTImpressao.Rows
                Dim vf As New Relatorios.Profissional.P098.Formula.VolumeFormacaoPTurma
                vf.Disciplina = DataRows.Try(DR, "Disciplina", "")
                vf.Professor = DataRows.Try(DR, "Professor", "")
                vf.NumHorasAnoLetivo = DataRows.Try(DR, "NumHorasAnoLectivo", 0.0)
                vf.TemposAnoLetivo = DataRows.Try(DR, "TemposAnoLectivo", 0.0)
                vf.TemposLeccionados = DataRows.Try(DR, "TemposLeccionados", 0.0)
                vf.TemposEmFalta = DataRows.Try(DR, "TemposEmFalta", 0.0)

                vf.DataPrevistaConclusao = DataRows.Try(DR, "DataPrevistaConclusao", "")

                ListaHashs.Add(vf)
            Next

            ' In hours mode the totals are rounded to two decimals and the year-units total is not
            ' set; in units mode CInt converts them with rounding of halves to even (12.5 becomes
            ' 12), except TemposEmFalta, which keeps two decimals.
            If MostraHorasEmVez_Tempos Then
                oConstrutor.SumVolumeFormacaoPTurma_NumHorasAnoLetivo = CStr(InovarServices.GLOBAL_.UtilService.Arredonda(sum_NumHorasAnoLectivo, 2))
                oConstrutor.SumVolumeFormacaoPTurma_TemposLeccionados = CStr(InovarProfissionalDAL.DAL.UtilService.Arredonda(sum_TemposLeccionados, 2))
                oConstrutor.SumVolumeFormacaoPTurma_TemposEmFalta = CStr(InovarProfissionalDAL.DAL.UtilService.Arredonda(sum_TemposEmFalta, 2))
            Else
                oConstrutor.SumVolumeFormacaoPTurma_NumHorasAnoLetivo = CStr(CInt(sum_NumHorasAnoLectivo))
                oConstrutor.SumVolumeFormacaoPTurma_TemposAnoLetivo = CStr(CInt(sum_TemposAnoLectivo))
                oConstrutor.SumVolumeFormacaoPTurma_TemposLeccionados = CStr(CInt(sum_TemposLeccionados))
                oConstrutor.SumVolumeFormacaoPTurma_TemposEmFalta = CStr(InovarProfissionalDAL.DAL.UtilService.Arredonda(sum_TemposEmFalta, 2))
            End If

            Dim oViewReport As New Relatorios.Profissional.P098(oConstrutor)
            oViewReport.AddRows(ListaHashs)
            oViewReport.SetToReport()

            ' Each class adds its page to the shared document, which is published once after the
            ' loop.
            AddPage(oViewReport, DownloadContentType.Pdf, False)
        Next

        ' Published once after every class has been added, named after the short report name and
        ' passing on the send flag stored by Print(send).
        _pdf = PublishWithFileName(_send, DownloadContentType.Pdf, ".pdf", NomeReduzidoRelatorio, False)

        Cursor = Cursors.Default
    End Sub

End Class
