' Prints FCT lesson summaries through a Crystal report for the class and teacher chosen in the
' session. Print caches the class, teacher, course, years and selected student in fields. When the
' school settings ask for summaries per student, a dialog chooses between the selected student and
' all of the teacher's students and calls Imprimir. Imprimir renders one PDF per student that has
' data and merges them into one file. Otherwise a single class-wide PDF is built at once. Both
' paths export through GeraRelatorio and deliver with SendFile or Bus.Publish according to _send.
Imports Relatorios.Profissional
Imports System.IO
Imports Relatorios.Common
Imports i9.Reports
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarMais.Core.Shared

Public Class P096
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Sets _send for one run and restores True afterwards.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

#Region "IMPLEMENTAR INTERFACES"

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

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dictionary As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dictionary(item) = False
            Next

            Return dictionary
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.FormacaoCompetenciasModular}
        End Get
    End Property

    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


#End Region

    Public Sub New(ByVal nomeMenu As String, Optional NomeRelatorioAutilizar As String = "P096")

        NomeOriginalBotao = NomeRelatorioAutilizar
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeRelatorioAutilizar, NomeRelatorioAutilizar)
        ButtonToolTip = "Sumários FCT"

        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

#Region "CODIGO ESPECIFICO DO RELATORIO"

    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoFCT As New InovarProfissionalDAL.DAL.FCTService

    ''' <summary>
    ''' Print fills this state, and Imprimir and GeraRelatorio read it later, so a dialog callback
    ''' uses the values from the Print that opened the dialog.
    ''' </summary>
    Private _send As Boolean = True
    Private _IDTurma As Integer = 0
    Private _IDProfessor As Integer = 0
    Private _NomeProfessor As String = ""
    Private _NomeCurso As String = ""
    Private _AnoInicioFimTurma As String = ""
    Private _DTOMatriculaFCT As InovarProfissionalDAL.DALDTOs.DTOAlunosFCT = Nothing
    Private Sub Print()
        Cursor = Cursors.WaitCursor

        Dim sessao As SessionHelper = SessionHelper.GetFromSession
        Dim Application As ApplicationHelper = ApplicationHelper.GetFromApplication
        _IDTurma = sessao.Report.FK_Turma
        _IDProfessor = sessao.Report.FK_Professor
        _NomeProfessor = sessao.Report.Nome_Professor
        _NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)
        _AnoInicioFimTurma = ServicoTurma.DaAnoInicioFimCurso(_IDTurma)
        _DTOMatriculaFCT = sessao.ReportProfissional.Reporting_MatriculaAlunoFCT_MenuSumarios

        ' The per-student setting decides between a chooser dialog and an immediate class-wide
        ' report.
        If Application.Config_profissional.SumariosFCTPorAluno Then
            Dim ecl As New JEscolherAluno_Todos_SeleccionadoProfissional
            ecl.PodeImprimir = AddressOf Imprimir
            ecl.PopulateForm("Aluno Selecionado", "Todos os Alunos", False, False, False)
            ecl.ShowDialog()
        Else
            Cursor = Cursors.WaitCursor
            ' The class-wide query passes student key 0 and False, whereas Imprimir passes a real
            ' enrolment key and True.
            Dim Dt As DataTable = ServicoFCT.DaSumariosFCT(0, _IDTurma, _IDProfessor, False)
            If Dt.Rows.Count = 0 Then
                Me.Cursor = Cursors.Default
                MyMsg.W("Não existem dados para imprimir.", "Impressões")
                Exit Sub
            End If

            ' The student formula gets an empty text here, because the report covers the whole
            ' class.
            _pdf = GeraRelatorio(Dt, "").ToByteArray
            If _send Then SendFile(_pdf, "SumariosFCT.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "SumariosFCT", ".pdf", DownloadContentType.PDF))

            Cursor = Cursors.Default
        End If


        Cursor = Cursors.Default

    End Sub

    Private Sub Imprimir(ByVal TodosAlunos As Boolean, ImpWord As Boolean, ImpExcel As Boolean, AssinaturaServicosAdministracaoEscolar As Boolean, nomeReduzido As Boolean)

        cursor = Cursors.WaitCursor
        Dim Lista As New List(Of Stream)

        Dim Lista_Aluno_DTO As New List(Of InovarProfissionalDAL.DALDTOs.DTOAlunosFCT)

        ' Either every FCT student of the teacher in the class, sorted by name, or only the
        ' student selected in the summaries menu.
        If TodosAlunos Then
            Dim servicoTurmaWeb As New InovarProfissionalDAL.DAL.TurmaWebService
            For Each item In servicoTurmaWeb.DaListaAlunosFCT_DoProfessor(_IDTurma, _IDProfessor).OrderBy(Function(x) x.Nome)
                Lista_Aluno_DTO.Add(item)
            Next
        Else
            If _DTOMatriculaFCT Is Nothing Then
                Cursor = Cursors.Default
                MyMsg.W("Não indicou o(a) aluno(a).", "Impressões")
                Exit Sub
            Else
                Lista_Aluno_DTO.Add(_DTOMatriculaFCT)
            End If

        End If

        ' Students without summary rows add no stream. For example, three students of whom only
        ' one has rows give a one-item list.
        For Each alunoDTO In Lista_Aluno_DTO
            Dim _DT As DataTable = ServicoFCT.DaSumariosFCT(alunoDTO.PK_MatriculaAlunoFCT, _IDTurma, _IDProfessor, True)
            If _DT.Rows.Count = 0 Then
                Continue For
            End If
            ' The student label joins the process number and the name with a chevron, as in 123 »
            ' followed by the name.
            Dim Aluno As String = alunoDTO.Processo & " » " & alunoDTO.Nome


            Lista.Add(GeraRelatorio(_DT, Aluno))

        Next

        ' When no student had rows, nothing is merged and _pdf keeps its previous value.
        If Lista.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        Else
            ' The per-student PDF streams are merged into one byte array, which is then delivered
            ' under the name SumariosFCT.
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, Lista, False)
            If _send Then SendFile(_pdf, "SumariosFCT.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "SumariosFCT", ".pdf", DownloadContentType.PDF))
        End If

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds one PDF stream from the given table. The Aluno text fills the student formula and may
    ''' be empty.
    ''' </summary>
    Private Function GeraRelatorio(DT As DataTable, Aluno As String) As Stream

        Dim Application As ApplicationHelper = ApplicationHelper.GetFromApplication
        Using report As New P096_FCT_SumariosPorDocente
            report.Database.Tables(0).SetDataSource(DT)

            report.Subreports(0).Database.Tables(0).SetDataSource(Application.Escola_Profissional.LogotiposRelatoriosDataTable)
            report.Subreports(1).Database.Tables(0).SetDataSource(Application.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' ToCrystal(True) supplies the formula text for each value, while the model name below
            ' is written as an already-quoted literal.
            report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = Application.Escola_Profissional.NomeImpressao.ToCrystal(True)
            report.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = _NomeCurso.ToCrystal(True)
            report.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = _AnoInicioFimTurma.ToCrystal(True)

            report.DataDefinition.FormulaFields("Docente").Text = _NomeProfessor.ToCrystal(True)
            report.DataDefinition.FormulaFields("Aluno").Text = Aluno.ToCrystal(True)
            report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P096'"
            report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = Application.Config_profissional.LicenciadoNosRelatorios.ToCrystal(True)
            report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = Application.Config_profissional.NomeEmpresaNosRelatorios.ToCrystal(True)
            report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = Application.Config_profissional.MostraLicencaNosRelatorios & ""
            ' Export happens before the Using block disposes the report, and the stream returned
            ' here is what the callers convert or merge.
            Return report.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)

        End Using

    End Function

#End Region

End Class
