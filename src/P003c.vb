' Builds the recovery-period listing of students who missed, one Crystal Reports PDF per
' curricular module, and merges the results into a single PDF. Print checks that a discipline is
' set in the session. ImprimeMapa003c then reads the active recovery period, groups the selected
' disciplines by module, fills a shared DataTable for each module and passes it to
' ImprimeProvasRecuperacao for export. The merged bytes are kept in _pdf, which the PDF property
' exposes. Depending on _send, they are either downloaded or published on the bus.
Imports InovarMais.Core
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports i9.Reporting
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarServices
Imports InovarMais.Core.Reports.Models
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions.Data

Public Class P003c
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    ''' <summary>
    ''' The menu name and the report code P003c go to the school service to get the button text. The
    ''' code is passed for both of the remaining arguments. Clicking the button runs the
    ''' parameterless Print.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P003c"
        ButtonToolTip = "Época de recuperação - Listagem de alunos que faltaram"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        SetActionToPrintClick(AddressOf Print)
    End Sub
    ''' <summary>
    ''' True sends the merged PDF as a download. False publishes it on the bus instead. Only
    ''' Print(send) changes it.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Lets callers of the report interface choose delivery for a single run. Resetting to True
    ''' afterwards keeps button clicks downloading.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Maps every member of ReportDataNeeded to False, so the dictionary always holds one
            ' False entry per enum value.
            Dim _dic As New Generic.Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                _dic(item) = False
            Next
            Return _dic
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property
    ''' <summary>
    ''' Holds the merged PDF of the last run that produced pages. It is Nothing before that, and a
    ''' run that finds no data leaves the previous value in place.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Dim _pdf As Byte()
    ''' <summary>
    ''' Passed to the MostraDataImpressao formula. Nothing in this class sets it to False.
    ''' </summary>
    Dim _ImprimeData As Boolean = True

    Private Sub Print()
        Dim sh As SessionHelper = SessionHelper.GetFromSession
        ' Warns and stops when no discipline is chosen in sh.Report. The disciplines actually
        ' listed come from sh.ReportProfissional in ImprimeMapa003c.
        If sh.Report.FK_Disciplina = 0 Then
            MyMsg.W("Não indicou a disciplina.", "Impressões")
            Return
        End If


        ImprimeMapa003c()
    End Sub
    Private Sub ImprimeMapa003c()
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        Dim PrS As New InovarProfissionalDAL.DAL.ProvasRecuperacaoService
        Dim DS As New InovarProfissionalDAL.DAL.UtilService
        Dim TS As New InovarProfissionalDAL.DAL.TurmaService
        Dim sh As SessionHelper = SessionHelper.GetFromSession(), ah As ApplicationHelper = ApplicationHelper.GetFromApplication

        Dim files As New List(Of System.IO.Stream)
        Dim PDF3c As System.IO.Stream = Nothing

        ' Ep is the school's active recovery period for the current school year. Its key selects
        ' the students for each discipline and module.
        Dim Ep As InovarProfissionalDAL.DALDTOs.DTOEpocasRecuperacao = PrS.DaEpocaRecuperacaoActiva(ah.Escola.ID, sh.AnoLectivoProfissional.AnoLectivoInteiro)
        Dim DF As New InovarProfissionalDAL.DAL.HabilitacaoService

        ' One table is reused for every module and cleared at the start of each. Rows are added by
        ' position, so the column order here decides which value lands in which report field.
        Dim DT As New DataTable
        DT.Columns.Add("NumProcesso", GetType(Integer))
        DT.Columns.Add("Nome", GetType(String))
        DT.Columns.Add("Classificação Final", GetType(String))
        DT.Columns.Add("Aprovado", GetType(String))
        DT.Columns.Add("Turma", GetType(String))
        DT.Columns.Add("Livro", GetType(String))
        DT.Columns.Add("Folha", GetType(String))
        DT.AcceptChanges()
        Dim LstDisciplinas As List(Of Integer) = sh.ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao, DataProva As String = ""
        Dim Disciplina As String = ""

        Dim FiltroModulos As System.Data.DataSet = New InovarServices.GLOBAL_.Profissional.ProfissionalProvasRecuperacaoService().DaListaModulosProvaRecuperacao(sh.AnoLectivoProfissional.AnoLectivoInteiro, LstDisciplinas, ah.Escola.ID)

        ' Maps each module ID to the distinct discipline IDs that list it. For example, rows
        ' (7,3), (7,5), (7,3) give 7 -> [3,5]. Each module then yields one report, however many
        ' disciplines share it.
        Dim DicMods As New Dictionary(Of Integer, List(Of Integer))

        For Each Row As Data.DataRow In FiltroModulos.Tables(0).Rows
            Dim idMod As Integer = Row.Try("IDModulo", 0)
            Dim idDisc As Integer = Row.Try("FK_Disciplina", 0)
            If Not DicMods.ContainsKey(idMod) Then
                DicMods.Add(idMod, New List(Of Integer))
            End If
            If Not DicMods(idMod).Contains(idDisc) Then
                DicMods(idMod).Add(idDisc)
            End If
        Next

        For Each Modulo As Integer In DicMods.Keys
            DT.Clear()
            Disciplina = ""
            For Each Disc In DicMods(Modulo)
                ' Disciplina is cleared for each module and filled only while empty, so each module's
                ' report uses the name of the first discipline read for that module.
                If Trim(Disciplina) = "" Then
                    Disciplina = New InovarProfissionalDAL.DAL.Disciplina(Disc).NomeExtenso
                End If
                ' Students from every discipline of the module go into the same table.
                For Each Aluno As InovarProfissionalDAL.DALDTOs.DTOAlunosProvaRecuperacao In PrS.DaListaAlunosProvaRecuperacaoWeb_P003C(Ep.PK_EpocaRecuperacao, Disc, Modulo)
                    Dim NotasAP() As String = Split(Aluno.Nota, ",")
                    Dim ClassificacaoFinal As String = ""
                    Dim Livro As String = "", Folha As String = ""
                    Dim ObsAluno As String = ""
                    ' DataProva keeps the last date seen and is not reset per module. A module
                    ' whose students have no date therefore prints the date from an earlier
                    ' module, or an empty string if none was seen yet.
                    If Aluno.Data.HasValue Then DataProva = Aluno.Data.Value
                    ' ObsAluno, ClassificacaoFinal, Livro and Folha are all empty strings here, so
                    ' those report columns print blank.
                    DT.Rows.Add(Aluno.Processo, Aluno.Nome, ObsAluno, ClassificacaoFinal, TS.DaNomeDaTurma(Aluno.FK_Turma, ah.Config_profissional.AnoCurricular123), Livro, Folha)
                    DT.AcceptChanges()
                Next
            Next
            ' The row count converts to Boolean. Modules with no students are skipped and produce
            ' no PDF.
            If DT.Rows.Count Then
                Dim ModCurricular As New InovarProfissionalDAL.DAL.ModuloCurricular(Modulo)
                Dim NumNomeMod As String = ModCurricular.Codigo & " - " & ModCurricular.Designacao
                ' For example, code 4 with designation Gestão gives "4 - Gestão" when natural
                ' module order is on, and just "Gestão" otherwise.
                If Not ah.Config_profissional.ConfigOrdemNAturalModulos Then
                    NumNomeMod = ModCurricular.Designacao
                End If
                PDF3c = ImprimeProvasRecuperacao(DT, NumNomeMod, Disciplina, DataProva)
                If PDF3c IsNot Nothing Then files.Add(PDF3c)
            End If
        Next

        If files.Count Then
            ' Reached only when at least one module produced a stream. The streams are joined in
            ' module order into one byte array.
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, files, False)
            ' The download uses a fixed file name. The bus message carries the session id, with
            ' the base name and extension given separately.
            If _send Then SendFile(_pdf, "Epoca_Recuperacao_Faltas.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Epoca_Recuperacao_Faltas", ".pdf", DownloadContentType.Pdf))
        Else
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
        End If


        Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Exports one module's table through the P03c_Epoca_Recuperacao_Faltaram report. Using
    ''' disposes the report only after ExportToStream has produced the stream that is returned.
    ''' </summary>
    Private Function ImprimeProvasRecuperacao(ByVal DT As DataTable, Modulo As String, NomeDisciplina As String, DataProva As String) As System.IO.Stream
        Dim sh As SessionHelper = SessionHelper.GetFromSession(), ah As ApplicationHelper = ApplicationHelper.GetFromApplication

        Dim Ms As System.IO.Stream = Nothing
        Dim Report As CrystalDecisions.CrystalReports.Engine.ReportDocument

        Report = New P03c_Epoca_Recuperacao_Faltaram

        Using Report

            Report.Database.Tables(0).SetDataSource(DT)
            ' Both subreports receive the school's logo table.
            Report.Subreports(0).Database.Tables(0).SetDataSource(ah.Escola_Profissional.LogotiposRelatoriosDataTable)
            Report.Subreports(1).Database.Tables(0).SetDataSource(ah.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' Formula text must be a Crystal string literal, hence the single quotes around each
            ' value. Names pass through FazTexto first, while the year, test date and management
            ' body type are inserted as they are.
            Report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ah.Escola_Profissional.NomeImpressao) & "'"

            Report.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & sh.AnoLectivoProfissional.AnoLectivoTexto & "'"

            Report.DataDefinition.FormulaFields("NomeDisciplina").Text = "'" & UtilsProfissional.FazTexto(NomeDisciplina) & "'"
            Report.DataDefinition.FormulaFields("DataProfessor").Text = "'" & DataProva & "'"
            Report.DataDefinition.FormulaFields("NomeModulo").Text = "'" & UtilsProfissional.FazTexto(Modulo) & "'"

            Report.DataDefinition.FormulaFields("NomePresidente").Text = "'" & UtilsProfissional.FazTexto(ah.Escola.NomeOrgaoGestao) & "'"
            Report.DataDefinition.FormulaFields("CargoDireccao").Text = "'" & ah.Escola.TipoOrgaoGestao & "'"


            Report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P003c'"

            Report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ah.Config_profissional.LicenciadoNosRelatorios) & "'"
            Report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(ah.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' Concatenating with an empty string turns the Boolean into True or False, which the
            ' formula reads as a Boolean literal.
            Report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = (ah.Config_profissional.MostraLicencaNosRelatorios & "")
            Report.Subreports(1).DataDefinition.FormulaFields("MostraDataImpressao").Text = _ImprimeData & ""


            Ms = Report.ExportToStream(ExportFormatType.PortableDocFormat)
        End Using
        Return Ms
    End Function

End Class
