Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.EnsinoBasico

''' <summary>
''' P036 - Mapa de Faltas do Aluno: the absences per subject of the selected student or of every
''' student of the class, for the subjects of the class or of the whole course. With
''' ComRecuperacaoFaltas (P036b) the recovered absences are shown as well.
''' </summary>
Public Class P036
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Chooses where the finished PDF goes: True downloads it with SendFile, False publishes it on
    ''' Bus; Print(send) sets it before opening the dialog and puts it back to True afterwards.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes of the last map produced, returned by PDF; it stays Nothing until a map is
    ''' exported and keeps its old value when a run stops on an empty student list or on no data.
    ''' </summary>
    Private _pdf As Byte()

    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    ''' <summary>When True the map also counts the absences that were recovered.</summary>
    Public Property ComRecuperacaoFaltas As Boolean = False

    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P036"
        ' The short name comes from EscolaService, given the menu name and "P036" for both of the
        ' other arguments; NomeReduzidoRelatorio returns it.
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Mapa de Faltas do Aluno"
        ' A click on the button goes to the parameterless Print, which only opens the choice
        ' dialog.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Lets a caller run the report without the download, e.g. Print(False) sends the PDF through
    ''' Bus instead.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send

        Print()
        _send = True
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

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is mapped to False, so the report declares that it
            ' needs none of them.
            Dim Result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each needDt As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                Result(needDt) = False
            Next

            Return Result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        Dim fr As New JEscolherDadosP036
        fr.PopulateForm()
        fr.PodeImprimir = AddressOf ImprimeMapa036
        fr.ShowDialog()
    End Sub

    Private Sub ImprimeMapa036(TodosAlunos As Boolean, DisciplinasCurso As Boolean)
        Dim sessao As SessionHelper = SessionHelper.GetFromSession
        Dim App As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim lista As New List(Of Integer)

        Dim IDTurma As Integer = sessao.Report.FK_Turma
        Dim NomeTurma As String = sessao.Report.Nome_Turma

        If TodosAlunos Then
            For Each dt As DTOListaAlunosDirectorTurma In ServicoTurma.DaListaAlunosTurma(IDTurma)
                lista.Add(dt.IDMatricula)
            Next
        ElseIf sessao.Report.FK_Matricula <> 0 Then
            lista.Add(sessao.Report.FK_Matricula)
        End If

        If lista.Count = 0 Then
            MyMsg.W("Não indicou o aluno que pretende imprimir.", "Impressões")
            Return
        End If

        Me.Cursor = Cursors.WaitCursor
        ' The cursor is reset before the early return, because Return skips the reset at the end
        ' of the method.
        Dim dt_Table As DataTable = ServicoImpressoes.ImprimirMapa036(IDTurma, lista, DisciplinasCurso, ComRecuperacaoFaltas)
        If dt_Table.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Return
        End If

        Using Relat As New P036_Mapa_Faltas_Aluno
            ' The map rows feed the main report, and both subreports get the school's logo table.
            Relat.Database.Tables(0).SetDataSource(dt_Table)
            Relat.Subreports(0).Database.Tables(0).SetDataSource(App.Escola_Profissional.LogotiposRelatoriosDataTable)
            Relat.Subreports(1).Database.Tables(0).SetDataSource(App.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' Text formulas are wrapped in single quotes so the report reads them as string
            ' literals.
            Relat.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(App.Escola_Profissional.NomeImpressao) + "'"
            Relat.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" + UtilsProfissional.FazTexto(ServicoCurso.DaNomeCursoPelaTurma(IDTurma)) + "'"
            Relat.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" + ServicoTurma.DaAnoInicioFimCurso(IDTurma) + "'"

            Relat.DataDefinition.FormulaFields("AnoLectivo").Text = "'" + sessao.AnoLectivoProfissional.AnoLectivoTexto + "'"
            Relat.DataDefinition.FormulaFields("NomeTurma").Text = "'" + UtilsProfissional.FazTexto(sessao.ReportProfissional.NomeAnoDoProfissional + " " + NomeTurma) + "'"
            ' Boolean formulas are concatenated without quotes, so the report receives the value
            ' as True or False.
            Relat.DataDefinition.FormulaFields("ComRecuperacaoFaltas").Text = "" & ComRecuperacaoFaltas & ""

            ' With NomeOriginalBotao "P036" this yields 'Mod. P036'.
            Relat.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. " & NomeOriginalBotao & "'"
            Relat.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" + UtilsProfissional.FazTexto(App.Config_profissional.LicenciadoNosRelatorios) + "'"
            Relat.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" + App.Config_profissional.NomeEmpresaNosRelatorios + "'"
            Relat.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & App.Config_profissional.MostraLicencaNosRelatorios & ""

            ' The PDF is kept in _pdf before branching, so PDF returns it whether it was
            ' downloaded or published with the session id, name and extension.
            _pdf = Relat.ExportToStream(DownloadContentType.Pdf.ToCrystalFormat).ToByteArray
            If _send Then SendFile(_pdf, "Mapa_Faltas_Aluno.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Faltas_Aluno", ".pdf", DownloadContentType.Pdf))
        End Using
        Me.Cursor = Cursors.Default
    End Sub

End Class
