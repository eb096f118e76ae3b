' Builds a printable PAP assessment sheet for the class selected in the session. Print fills a
' table with each student whose PAP grade is above zero, writing the grade as a number and in
' words. It then gathers the distinct non-blank grade dates and opens a date-choice dialog. The
' dialog calls ImprimeMapa, which filters a copy of that table to the chosen date, fills the
' report and its subreports, and publishes it as PDF or Word. DT, IDTurma, NomeTurma and _send
' carry state from Print to that callback, so Print must run first.
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL.DAL
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico

Public Class P085
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

#Region "Declaraions"
    Dim _send As Boolean = True
    ''' <summary>
    ''' Holds the last exported document, exposed through PDF; it stays Nothing until ImprimeMapa
    ''' has run.
    ''' </summary>
    Private _pdf As Byte()
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoCurso As New CursoService
    Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService

    Private IDTurma As Integer = 0
    Private NomeTurma As String = ""
    ''' <summary>
    ''' Student rows built by Print; ImprimeMapa only filters copies of it, so several dates can be
    ''' printed from the same data.
    ''' </summary>
    Dim DT As New DataTable
#End Region

#Region "Constructor"
    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P085"
        Me.ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P085")
        Me.ButtonToolTip = "Pauta de avaliação da PAP"
        ' A click runs the parameterless Print, which forwards True, so clicking always sends the
        ' file.
        Me.SetActionToPrintClick(New System.Action(AddressOf Print))
    End Sub
#End Region


#Region "Properties"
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
#End Region

#Region "Clique no botão"

    ''' <summary>
    ''' DT is rebuilt on each call so rows from a previous class are not carried over. _send is kept
    ''' for the later ImprimeMapa call.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        DT = New DataTable
        DT.Columns.Add("Numero", GetType(Integer))
        DT.Columns.Add("Nome", GetType(String))
        DT.Columns.Add("Classificacao", GetType(String))
        DT.Columns.Add("Data", GetType(String))
        DT.AcceptChanges()
        Dim SESS = SessionHelper.GetFromSession
        Dim APP = ApplicationHelper.GetFromApplication

        IDTurma = SESS.Report.FK_Turma
        ' Fetched once here and kept in a field because ImprimeMapa prints it.
        NomeTurma = ServicoTurma.DaNomeDaTurma(IDTurma, APP.Config_profissional.AnoCurricular123)

        Me.Cursor = Cursors.WaitCursor
        Dim Lista As List(Of DTOAlunosPAP) = ServicoTurma.DaListaAlunosPAP(IDTurma)
        For Each Aluno In Lista
            ' Students with no grade above zero are left out of the sheet entirely.
            If Aluno.Nota_PAP > 0.0 Then
                Dim NrProcesso As Integer = Aluno.Processo
                ' The grade's text is cut at the comma, so a grade shown as 14,5 gives parts 14
                ' and 5 and the words PorExtenso2 of 14, then " vírgula ", then PorExtenso2 of 5.
                ' A whole grade gives one part, and any other part count leaves the words empty.
                Dim nota As String() = Split(Aluno.Nota_PAP, ",")
                Dim Texto2 As String = ""
                If nota.Length = 1 Then Texto2 = ServicoUtil.PorExtenso2(nota(0))
                If nota.Length = 2 Then Texto2 = ServicoUtil.PorExtenso2(nota(0)) & " vírgula " & ServicoUtil.PorExtenso2(nota(1))
                DT.Rows.Add(NrProcesso, Aluno.Nome, Aluno.Nota_PAP & " (" & Texto2 & ")", Aluno.Data_Nota)
            End If
        Next
        DT.AcceptChanges()
        ' An empty table means no student had a positive grade, so the dialog is not shown.
        If DT.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem Alunos para imprimir.", "Impressões")
            Exit Sub
        End If

        Me.Cursor = Cursors.Default

        'Ver quais Datas diferentes existem
        Dim L As New List(Of String)
        For Each r As DataRow In DT.Rows
            If Not r.Item("Data") Is DBNull.Value Then
                If Trim(r.Item("Data")) <> "" And Not L.Contains(r.Item("Data")) Then
                    L.Add(r.Item("Data"))
                End If
            End If
        Next

        Dim f As New JEscolherDatas With {
            .listaDatas = L
        }
        f.PopulateForm()
        ' The dialog calls ImprimeMapa with the chosen date and the Word flag; the report is built
        ' only there.
        f.PodeImprimir = AddressOf ImprimeMapa
        f.ShowDialog()

    End Sub

#End Region


#Region "RelaçãoAlunos"


    Private Sub Print()
        Print(True)
    End Sub

    ''' <summary>
    ''' An empty DataImprimir keeps all rows; otherwise only rows whose Data equals it exactly are
    ''' printed. For rows dated A, A, B and blank, choosing A prints the two A rows.
    ''' </summary>
    Private Sub ImprimeMapa(DataImprimir As String, ImpWord As Boolean)
        Me.Cursor = Cursors.WaitCursor
        Dim NOVADT As New DataTable
        ' Works on a copy so DT keeps every row for another choice.
        NOVADT = DT.Copy
        Dim APP = ApplicationHelper.GetFromApplication

        If Not DataImprimir = "" Then
            ' Rows are collected first and removed afterwards, because removing from NOVADT.Rows
            ' while enumerating it would break the For Each.
            Dim Lista As New List(Of DataRow)
            For Each dr As DataRow In NOVADT.Rows
                If dr.Item("Data") Is DBNull.Value Then Lista.Add(dr) : Continue For
                If Trim(dr.Item("Data")) = "" Then Lista.Add(dr) : Continue For
                If dr.Item("Data") <> DataImprimir Then Lista.Add(dr) : Continue For
            Next
            For I = 0 To Lista.Count - 1
                NOVADT.Rows.Remove(Lista(I))
            Next
            NOVADT.AcceptChanges()
        End If
        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        Using Rpt As New P085_Pauta_Avaliacao_PAP
            Rpt.Database.Tables(0).SetDataSource(NOVADT)
            Rpt.Subreports(0).Database.Tables(0).SetDataSource(APP.Escola_Profissional.LogotiposRelatoriosDataTable)
            Rpt.Subreports(1).Database.Tables(0).SetDataSource(APP.Escola_Profissional.LogotiposRelatoriosDataTable)
            ' Formula text is wrapped in single quotes so the report reads it as a string literal.
            Rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(APP.Escola_Profissional.NomeImpressao) & "'"
            Rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            Rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"
            Rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto & "'"
            Rpt.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"

            Rpt.DataDefinition.FormulaFields("CargoDireccao").Text = "'" & APP.Escola.TipoOrgaoGestao & "'"
            Rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P085'"
            Rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(APP.Config_profissional.LicenciadoNosRelatorios) & "'"
            Rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(APP.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' The two-argument If falls back to an empty formula when the converted setting is
            ' Nothing.
            Rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = If(CStr(APP.Config_profissional.MostraLicencaNosRelatorios), "")
            ' The Word flag picks both the content type and the extension, DOCX or PDF. Using then
            ' disposes the report, while _pdf keeps the bytes.
            _pdf = Publish(Rpt, _send, If(ImpWord, DownloadContentType.WordDOCX, DownloadContentType.Pdf), If(ImpWord, ".docx", ".pdf"), False)
        End Using
        Me.Cursor = Cursors.Default
    End Sub

#Region "Niveis Ensino"
    Public Overridable ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Devolve os niveis de ensino onde este botão faz sentido para ser ativo
            Return New NivelEnsino() {
                NivelEnsino.Ensino_Profissional
            }
        End Get
    End Property
#End Region

#End Region


    ''' <summary>
    ''' Only Turma is marked as needed, matching Print's use of Report.FK_Turma. Every other entry
    ''' starts as False from the loop.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each check As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(check) = False
            Next
            result(ReportDataNeeded.Turma) = True
            result(ReportDataNeeded.Turmas) = False
            Return result
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


End Class
