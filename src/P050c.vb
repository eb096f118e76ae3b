' Produces PAP jury minutes as one merged PDF, either for the student selected in the session or
' for every PAP student of the session's class. A click runs Print, which opens a dialog whose
' callback is ConfiguraImpressao. For each student, ConfiguraImpressao fills a shared DataTable
' with jury names, grades and minutes text, and passes it to ImprimeAta. ImprimeAta exports one
' PDF stream per student, or Nothing when the student has no jury rows. The collected streams are
' merged into _pdf and then sent or published according to _send. A warning is shown when nothing
' was produced.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarServices


Public Class P050c
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    ''' <summary>
    ''' When True the merged file is downloaded; when False it is published on the bus. Print(send)
    ''' restores it to True after Print() returns.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' The last merged PDF. It stays Nothing when no student had jury rows.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' The label is resolved from the menu name and the "P050c" code, and a click is wired to the
    ''' parameterless Print.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)
        MyBase.New()


        NomeOriginalBotao = "P050c"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P050c")
        ButtonToolTip = "Ata da PAP"

        SetActionToPrintClick(AddressOf Print)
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
    ''' The send choice lasts only until Print() returns, so it applies to a ConfiguraImpressao
    ''' callback that runs before then.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    Public Overridable ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() _
      Implements IAmReportButton.NiveisEnsino
        Get
            ' Only the Secundario level is offered.
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) _
     Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value maps to False, in a new dictionary on each read.
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each s As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(s) = False

            Next
            Return dic

        End Get
    End Property

    Dim ServicoProvasRecuperacao As New InovarProfissionalDAL.DAL.ProvasRecuperacaoService
    Dim ServicoCurso As New InovarProfissionalDAL.DAL.CursoService

    Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    Private Sub Print()
        Dim form As New JEscolherAluno_Todos_SeleccionadoProfissional
        ' The dialog calls ConfiguraImpressao with the all-or-selected choice and the other print
        ' options.
        form.PodeImprimir = AddressOf ConfiguraImpressao
        form.ShowDialog()
    End Sub

    Private Sub ConfiguraImpressao(ByVal Todos As Boolean, ByVal ImpWord As Boolean,
                                   ByVal ImpExcel As Boolean,
                                   ByVal AssinaturaServicosAdministracaoEscolar As Boolean, nomeReduzido As Boolean)
        Me.Cursor = Cursors.WaitCursor

        ' Rows are added positionally as jury name, jury grade and minutes text. The report reads
        ' these three columns by name.
        Dim TableDT As New DataTable

        TableDT.Columns.Add("Disciplina", GetType(String))
        TableDT.Columns.Add("Docente", GetType(String))
        TableDT.Columns.Add("Ata", GetType(String))
        TableDT.AcceptChanges()
        Dim Ficheiros As New List(Of System.IO.Stream)
        Dim s As System.IO.Stream
        Dim dalEmpresa As New InovarProfissionalDAL.DAL.EmpresaService
        Dim Sessao As SessionHelper = SessionHelper.GetFromSession()
        Dim App As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim service As New InovarProfissionalDAL.DAL.UtilService
        ' The class name depends on the AnoCurricular123 setting; the course is looked up from the
        ' same session class.
        Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(Sessao.Report.FK_Turma, App.Config_profissional.AnoCurricular123)
        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(Sessao.Report.FK_Turma)
        If Todos = False Then
            Dim ListaDTOJuriPAP As List(Of InovarProfissionalDAL.DALDTOs.DTOJuriPAP) =
              dalEmpresa.DaListaJurisPAP(Sessao.ReportProfissional.Reporting_FK_MatriculaAlunoPAP)
            Dim NomeActa As String = dalEmpresa.DaActaJuriPAP(Sessao.ReportProfissional.Reporting_FK_MatriculaAlunoPAP)
            For Each dto As InovarProfissionalDAL.DALDTOs.DTOJuriPAP In ListaDTOJuriPAP
                ' The same minutes text is repeated on every row, and ImprimeAta reads it from the
                ' first row.
                TableDT.Rows.Add(If(nomeReduzido, service.DaNomeReduzido(dto.NomeJuri), dto.NomeJuri), dto.Nota_Juri, NomeActa)
            Next
            TableDT.AcceptChanges()
            s = ImprimeAta(TableDT, NomeTurma, NomeCurso, Sessao.ReportProfissional.Reporting_NomeAluno_MatriculaAlunoPAP, Sessao.ReportProfissional.Reporting_ProcessoAluno_MatriculaAlunoPAP)
            If s IsNot Nothing Then
                Ficheiros.Add(s)
            End If
        Else
            Dim ListaDTOAlunosPAP As List(Of InovarProfissionalDAL.DALDTOs.DTOAlunosPAP) =
              ServicoTurma.DaListaAlunosPAP(Sessao.Report.FK_Turma)
            For Each dtoAlunosPAP As InovarProfissionalDAL.DALDTOs.DTOAlunosPAP In ListaDTOAlunosPAP
                ' The table is reused for each student. Clearing is safe because the previous
                ' student's report was already exported inside ImprimeAta.
                TableDT.Clear()
                Dim ListaDTOJuriPAP As List(Of InovarProfissionalDAL.DALDTOs.DTOJuriPAP) =
                  dalEmpresa.DaListaJurisPAP(dtoAlunosPAP.PK_MatriculaAlunoPAP)
                Dim NomeActa As String = dalEmpresa.DaActaJuriPAP(dtoAlunosPAP.PK_MatriculaAlunoPAP)
                For Each dto As InovarProfissionalDAL.DALDTOs.DTOJuriPAP In ListaDTOJuriPAP
                    TableDT.Rows.Add(If(nomeReduzido, service.DaNomeReduzido(dto.NomeJuri), dto.NomeJuri), dto.Nota_Juri, NomeActa)
                Next
                TableDT.AcceptChanges()
                ' A student with no jury rows gets Nothing back and is left out of the merge.
                s = ImprimeAta(TableDT, NomeTurma, NomeCurso, dtoAlunosPAP.Nome, dtoAlunosPAP.Processo)
                If s IsNot Nothing Then
                    Ficheiros.Add(s)
                End If
            Next
        End If

        If Ficheiros.Count <> 0 Then
            ' The streams are merged in student order into one PDF byte array.
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, Ficheiros, False)
            If _send Then Me.SendFile(_pdf, "Ata_PAP.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ata_PAP", ".pdf", DownloadContentType.Pdf))
        Else
            ' Reached when the selected student, or every student of the class, had no jury rows.
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
        End If
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Returns a PDF stream for one student's jury table, or Nothing when the table is empty, so
    ''' callers must check for Nothing.
    ''' </summary>
    Private Function ImprimeAta(ByVal DT As DataTable, ByVal NomeTurma As String, ByVal NomeCurso As String, ByVal NomeAluno As String, ByVal Processo As String) As System.IO.Stream
        Dim ms As System.IO.Stream = Nothing
        If DT.Rows.Count = 0 Then
            Return ms
        End If

        Dim AssuntosTratadosTable As New DataTable
        Dim App As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim Sessao As SessionHelper = SessionHelper.GetFromSession()
        AssuntosTratadosTable.Columns.Add("AssuntosTratadosActa", GetType(String))
        AssuntosTratadosTable.AcceptChanges()
        ' Column 2 of the first row holds the minutes text. It is split into AssuntosTratadosTable
        ' for subreport 0.
        Dim texto As String = DT.Rows(0)(2)
        Dim servico As New InovarProfissionalDAL.DAL.ImpressoesServiceNew()
        servico.CheckTamanhoTextoAta(texto, AssuntosTratadosTable)
        Dim Report As CrystalDecisions.CrystalReports.Engine.ReportDocument = New P050c_Acta_PAP
        Using Report
            RedimensionaPictureBoxsSubReports(Report)
            Dim CrDs As DataTable = RedimensionaLogosSubReportsProfissional(Report, App.Escola_Profissional.LogotiposRelatoriosDataTable, DefaultPictureBoxHeight, DefaultPictureBoxWidth, DefaultPictureBoxHeightPOPH, DefaultPictureBoxWidthPOPH)

            Report.Database.Tables(0).SetDataSource(DT)
            ' Subreports are addressed by position: 0 is the discussed topics, 1 the header with
            ' logos and school name, and 2 the footer. The indexes depend on the order inside the
            ' report file.
            Report.Subreports(1).Database.Tables(0).SetDataSource(CrDs)

            Report.Subreports(2).Database.Tables(0).SetDataSource(CrDs)
            Report.Subreports(0).Database.Tables(0).SetDataSource(AssuntosTratadosTable)
            Report.Subreports(1).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(App.Escola_Profissional.NomeImpressao) & "'"

            Report.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & Sessao.AnoLectivoProfissional.AnoLectivoTexto & "'"
            Report.DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            Report.DataDefinition.FormulaFields("Turma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
            Report.DataDefinition.FormulaFields("NomeAluno").Text = "'" & UtilsProfissional.FazTexto(NomeAluno) & "'"
            ' Processo is inserted as is, while the names and course pass through FazTexto.
            Report.DataDefinition.FormulaFields("Processo").Text = "'" & Processo & "'"
            Report.DataDefinition.FormulaFields("CargoDireccao").Text = "'" & App.Escola.TipoOrgaoGestao & "'"

            Report.Subreports(2).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P050c'"
            Report.Subreports(2).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(App.Config_profissional.LicenciadoNosRelatorios) & "'"
            Report.Subreports(2).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(App.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            Report.Subreports(2).DataDefinition.FormulaFields("MostraLicenciamento").Text = App.Config_profissional.MostraLicencaNosRelatorios & ""
            ' The exported stream is returned after Using disposes the report, and the caller
            ' collects it for merging.
            ms = Report.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)

        End Using
        Return ms
    End Function
End Class
