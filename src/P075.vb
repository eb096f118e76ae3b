' Builds a PDF evaluation sheet for one module of a professional course, with the grade dates.
' Print works out the training component from the session's report context and opens a
' module-picker dialog. The dialog calls ImprimeMapa075 back with the chosen module and its grade
' table. That callback filters the zero-grade rows, collects the teacher and director names, fills
' a Crystal report, and either sends the PDF to the browser or publishes it on the bus. The bytes
' are kept in _pdf for the PDF property.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Reporting
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.Color
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL
Imports InovarServices.CrystalReportsExtensions


Public Class P075
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

#Region "Classes de Serviço"
    ''' <summary>
    ''' Picks the delivery at export time: True calls SendFile, False publishes an ImprimeRelatorio
    ''' message. It stays True except while Print(send) runs.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Holds the last exported report bytes and stays Nothing until the first export.
    ''' </summary>
    Dim _pdf() As Byte
    Dim ServicoImpressoes As New ImpressoesService
    Dim ServicoCurso As New CursoService
    Dim ServicoTurma As New TurmaService
    Dim ServicoMatricula As New MatriculaService
    Dim ServicoProfessor As New ProfessorService
    Dim ServicoTurmaWeb As New TurmaWebService

#End Region

    ''' <summary>
    ''' Sets the delivery mode for this one run, then puts True back so later button clicks still
    ''' send to the browser. The callback only sees False if it runs before Print() returns.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    ''' <summary>
    ''' ButtonText comes from EscolaService, built from the menu name and the code "P075". A click
    ''' runs the private Print.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)
        MyBase.New()

        'Catalogação da Função
        NomeOriginalBotao = "P075"

        'Atribuição do Nome e da descrição
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Pauta de Avaliação por Módulo (com datas)"

        'Atribuição da Acção do Botão
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub


#Region "IAmReportButton"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value maps to False, because the report takes its context from the
    ''' session instead.
    ''' </summary>
    Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim Dic As New Generic.Dictionary(Of ReportDataNeeded, Boolean)

            For Each Item As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                Dic(Item) = False
            Next

            Return Dic
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


#End Region

    Private Sub Print()

        Dim IDComponente As Integer = 0
        Dim Sessao As SessionHelper = SessionHelper.GetFromSession

        Dim ID_OfertaTurno As Integer = Sessao.Report.FK_OfertaTurno
        ' With no shift offer (0), the component is found through the curricular offer of the
        ' session's class and discipline. Otherwise it comes straight from the shift offer.
        If ID_OfertaTurno = 0 Then
            IDComponente = ServicoCurso.DaIDComponenteFormacaoPelaOfertaCurricular(ServicoCurso.DaIDOfertaCurricularPelaTurmaDisciplina(Sessao.Report.FK_Turma, Sessao.Report.FK_Disciplina))
        Else
            IDComponente = ServicoMatricula.DaIDComponenteFormacaoPelaOfertaTurno(ID_OfertaTurno)
        End If

        Dim JEMD As JEscolherModuloData = New JEscolherModuloData
        Jemd.PopulateForm(False, False, False, True, Sessao.Report.FK_Professor, Sessao.Report.FK_Disciplina, Sessao.Report.FK_Turma, IDComponente, ID_OfertaTurno, True, False, False)
        ' The dialog reports the user's choice by calling this delegate, so the report is built
        ' only from inside ImprimeMapa075.
        Jemd.PodeImprimir = AddressOf ImprimeMapa075
        Jemd.ShowDialog()

    End Sub

    ''' <summary>
    ''' Works on a copy of DTAvaliacao, so the dialog's table is left untouched by the edits and
    ''' deletions below.
    ''' </summary>
    Private Sub ImprimeMapa075(ByVal IDModulo As Integer, NomeModulo As String, ByVal DataModulo As Date, DataModuloString As String, ByVal DTAvaliacao As DataTable, ByVal ComAssinatura As Boolean, ByVal ComHoras As Boolean, ByVal RemoverNotasZero As Boolean, MostraDataImpressao As Boolean, ImpExcel As Boolean, ImpWord As Boolean, comNotasObs As Boolean, ByVal idDisciplina As Integer)

        Dim Dt As New DataTable
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        Dim Sessao As SessionHelper = SessionHelper.GetFromSession()
        Dim Aplicacao As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Dim idTurma As Integer = Sessao.Report.FK_Turma
        Dim NomeTurma As String = Sessao.Report.Nome_Turma
        Dim idProfessor As Integer = Sessao.Report.FK_Professor
        ' The curricular offer uses idDisciplina from the dialog, not the session's discipline. It
        ' decides which teachers are listed.
        Dim idOferta As Integer = ServicoCurso.DaIDOfertaCurricularPelaTurmaDisciplina(IDTURMA, idDisciplina)
        Dim NomeDisciplina As String = ""
        NomeDisciplina = (New Disciplina(idDisciplina)).NomeExtenso
        Dt = DTAvaliacao.Copy

        ' Process numbers of the students this teacher has in the class and discipline. Only these
        ' keep their zero-grade rows.
        Dim Pr As New List(Of Integer)
        For Each Aluno In ServicoProfessor.DaListaAlunosProfessor(idProfessor, idTurma, idDisciplina, 0)
            Pr.Add(Aluno.Processo)
        Next

        ' Only rows whose ClassificacaoNumero equals '0' are selected, and rows with other grades
        ' pass through unchanged. For example, a zero row for process 123 shows "--" if 123 is in
        ' Pr, but is dropped if it is not.
        Dim Linhas() As DataRow = Dt.Select("ClassificacaoNumero = '0'")
        Dim i As Integer
        For i = 0 To Linhas.Length - 1
            Dim Linha = Linhas(i)
            If Pr.Contains(CInt(Linha("NumProcesso"))) Then
                Linha("Classificacao") = "--"
                Linha("Aprovado") = "--"
                Linha("DataNota") = "--"
                ' Each edited row is committed at once. Deleted rows are only marked, and the
                ' array keeps its snapshot while the loop runs.
                Linha.AcceptChanges()
            Else
                Linha.Delete()
            End If
        Next

        ' The column is renamed before binding, so the report gets it as Data.
        Dt.Columns("DataNota").ColumnName = "Data"
        ' Commits the table, which removes the rows marked by Delete.
        Dt.AcceptChanges()

        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(idTurma)
        Dim NomeProfessor As String = ""
        Dim NomeDT As String = ""
        Dim NomeDCurso As String = ""

        ' Each active teacher of the offer is added once, and skipped if marked as not teaching
        ' this module. Names are joined with CRLF, so two teachers appear on two lines.
        Dim ListaProf As New List(Of Integer)
        For Each Professor In ServicoProfessor.DaListaProfessoresTurmaDisciplina(idOferta)
            If Not ListaProf.Contains(Professor.FK_Professor) And Professor.Activo Then
                ' A module that is missing from the returned dictionary counts as taught.
                Dim NlecionadoProf = New ModuloNaoLecionadoService().VerificaModuloNaoLecionadoProfessor(New List(Of Integer) From {IDModulo}, Professor.FK_Professor, idTurma, 0)
                Dim nlect As Boolean = False
                If NlecionadoProf.ContainsKey(IDModulo) Then
                    nlect = NlecionadoProf(IDModulo)
                End If

                If Not nlect Then
                    Dim Prof = New InovarProfissionalDAL.DALIDENT.Professor(Professor.FK_Professor)
                    If Trim(NomeProfessor) = "" Then
                        NomeProfessor = Prof.Nome
                    Else
                        NomeProfessor = NomeProfessor + vbCrLf + Prof.Nome
                    End If
                    ListaProf.Add(Professor.FK_Professor)
                End If
            End If
        Next
        NomeDT = ServicoTurmaWeb.DaNomeDirectorTurmaTurma(IDTurma, False)
        NomeDCurso = ServicoTurmaWeb.DaNomeDirectorCursoTurma(IDTurma, False)


        ' Disposes the report object once the export and delivery are done.
        Using Rel As New P075_Pauta_Avaliacao_Modulo_ComData()
            Rel.Database.Tables(0).SetDataSource(Dt)
            Rel.Subreports(0).Database.Tables(0).SetDataSource(Aplicacao.Escola_Profissional.LogotiposRelatoriosDataTable)
            Rel.Subreports(1).Database.Tables(0).SetDataSource(Aplicacao.Escola_Profissional.LogotiposRelatoriosDataTable)
            ' Formula text must be a quoted string literal. Names go through FazTexto before
            ' quoting, but AnoInicioFim, AnoLectivo and CargoDireccao are quoted directly.
            Rel.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(Aplicacao.Escola_Profissional.NomeImpressao) & "'"
            Rel.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & FazTexto(NomeCurso) & "'"
            Rel.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTURMA) & "'"
            Rel.DataDefinition.FormulaFields("NomeTurma").Text = "'" & Sessao.ReportProfissional.NomeAnoDoProfissional & " " & FazTexto(NomeTurma) & "'"
            Rel.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & Sessao.AnoLectivoProfissional.AnoLectivoTexto & "'"
            Rel.DataDefinition.FormulaFields("NomeDisciplina").Text = "'" & FazTexto(NomeDisciplina) & "'"
            Rel.DataDefinition.FormulaFields("NomeModulo").Text = "'" & FazTexto(NomeModulo) & "'"
            Rel.DataDefinition.FormulaFields("CargoDireccao").Text = "'" & Aplicacao.Escola.TipoOrgaoGestao & "'"
            Rel.DataDefinition.FormulaFields("Professor").Text = "'" & FazTexto(NomeProfessor) & "'"
            Rel.DataDefinition.FormulaFields("DirectorTurma").Text = "'" & FazTexto(NomeDT) & "'"
            Rel.DataDefinition.FormulaFields("DirectorCurso").Text = "'" & FazTexto(NomeDCurso) & "'"
            Rel.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P075'"
            Rel.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(Aplicacao.Config_profissional.LicenciadoNosRelatorios) & "'"
            Rel.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(Aplicacao.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' Left unquoted, so the formula gets the configuration value as bare text instead of a
            ' string literal.
            Rel.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = Aplicacao.Config_profissional.MostraLicencaNosRelatorios & ""
            ' Stores the PDF bytes before delivery, so PDF returns them even when they were
            ' published on the bus.
            _pdf = Rel.ExportToStream(InovarMais.Core.Shared.DownloadContentType.PDF.ToCrystalFormat).ToByteArray
            If _send Then SendFile(_pdf, "Pauta_Avaliacao_Modulo.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Pauta_Avaliacao_Modulo", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
        End Using

        ' Runs only after the Using block ends normally.
        Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub

End Class
