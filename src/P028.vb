' Builds a PDF that records lesson summaries per subject for one class over a date range the user
' picks. The constructor wires the toolbar click to the parameterless Print. Print opens a date
' dialog bounded by the school year and gives it ImprimeMapa028 as its callback. The callback
' loads the rows, picks one of two report layouts, fills the data sources and formula fields, and
' exports. It reads _send to decide between a browser download and a bus message, and it keeps the
' bytes in _pdf for the PDF property.
Imports EnsinoBasico.Reporting
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarServices.CrystalReportsExtensions

Public Class P028
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Holds the bytes of the most recent export, or Nothing until ImprimeMapa028 has exported one.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
#Region "Campos Privados"

    ''' <summary>
    ''' True means the PDF is downloaded with SendFile, and False means it is published on the bus.
    ''' Only Print(send) changes it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    Private ServicoCurso As New CursoService
    Private ServicoImpressoes As New ImpressoesService
    Private ServicoTurma As New TurmaService

#End Region

#Region "Construtor"

    Sub New(VeioDoMenuCursos As Boolean, nomeMenu As String)

        'Identificação do Botão
        Me.NomeOriginalBotao = "P028"
        Dim servicoEscola = New EscolaService()
        ' The toolbar caption comes from the school service, which is given the menu name and the
        ' button code.
        Me.ButtonText = servicoEscola.DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P028") 'Nome a aparecer na Toolbar
        Me.ButtonToolTip = "Registo de Sumários por Disciplina" 'Título de quando corres o mouse por cima
        Me.VeioDoMenuCursos = VeioDoMenuCursos

        Me.SetActionToPrintClick(AddressOf Print)

    End Sub

#End Region

#Region "Propriedades de IAmReportButton"
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public Overridable ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value maps to False, so this report asks for no preselected data. The
    ''' class is resolved from the session in ImprimeMapa028.
    ''' </summary>
    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each menu In [Enum].GetValues(GetType(ReportDataNeeded))
                res.Item(menu) = False
            Next menu
            Return res
        End Get
    End Property
#End Region

#Region "Impressão do mapa"

    ''' <summary>
    ''' Set by the constructor. It decides where ImprimeMapa028 takes the class id from.
    ''' </summary>
    Private VeioDoMenuCursos As Boolean


    ''' <summary>
    ''' Stores the caller's choice for the run, then restores True so later toolbar clicks go back
    ''' to downloading.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    Public Event ClicouBotao()
    Private Sub Print()

        RaiseEvent ClicouBotao()

        Dim AnoLectivoProfissional As SessionHelperAnoLectivoProfissional = SessionHelper.GetFromSession().AnoLectivoProfissional

        ' The range covers the school year, from 1 September to 31 August of the next year.
        ' Because + binds tighter than &, the upper bound adds before concatenating. For example,
        ' AnoLectivoInteiro = 2023 gives 01-09-2023 to 31-08-2024.
        Dim form As New JEscolherIntervaloDatasProfissional With {
            .Data_Minima = Utils.CDateMinha("01-09-" & AnoLectivoProfissional.AnoLectivoInteiro),
            .Data_Maxima = Utils.CDateMinha("31-08-" & AnoLectivoProfissional.AnoLectivoInteiro + 1),
            .PodeImprimir = AddressOf ImprimeMapa028
        }
        form.PopulateForm(Date.Now.Date, True, True, False)
        form.ShowDialog()

    End Sub

    Private Sub ImprimeMapa028(DataDe As Date, DataAte As Date, ImpWord As Boolean, MostraDataImpressao As Boolean,
                                      AlunosPorNumeroProcesso As Boolean, TodasDisciplinasCurso As Boolean)
        Dim _dt As New DataTable
        Dim Session = SessionHelper.GetFromSession()
        Dim Application = ApplicationHelper.GetFromApplication()

        ' This one setting chooses both how the service groups the summaries and which report
        ' layout is used.
        Dim sumariosPorHoraInicioFim = Application.Config_profissional.SumariosPorHoraInicioFim

        Cursor = Cursors.WaitCursor

        Dim ID_Turma As Integer

        ' From the courses menu, the class is found by the current school-year text. Otherwise it
        ' is the class already selected in the report session.
        If VeioDoMenuCursos Then
            ID_Turma = Session.ReportProfissional.GetIdTurmaPeloAnoLetivo(Session.AnoLectivoProfissional.AnoLectivoTexto)
        Else
            ID_Turma = Session.Report.FK_Turma
        End If

        Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(ID_Turma, Application.Config_profissional.AnoCurricular123)

        ' The student-order option is passed inverted, so ticking AlunosPorNumeroProcesso sends
        ' False.
        _dt = ServicoImpressoes.ImprimirSumariosDisciplina(ID_Turma, DataDe, DataAte, 0, Application.Config_profissional.ConfigOrdemNAturalModulos, Application.Config_profissional.AnoCurricular123,
                                                           sumariosPorHoraInicioFim, Not AlunosPorNumeroProcesso)

        ' With no rows, the cursor is restored and a warning is shown before any report object is
        ' created, so nothing is exported and _pdf keeps its previous value.
        If _dt.Rows.Count = 0 Then
            Cursor = Cursors.Default
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        Dim Nome_Curso As String = ServicoCurso.DaNomeCursoPelaTurma(ID_Turma)

        Dim rep As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing

        If Not sumariosPorHoraInicioFim Then
            rep = New P028_Registo_Sumarios_Por_Disciplina()
        Else
            rep = New P028_RegistoSumariosPorDisciplinaSemTempo()
        End If

        ' Using disposes the report document once the export and delivery are done, even if a
        ' formula assignment throws.
        Using rep
            rep.Database.Tables(0).SetDataSource(_dt)
            ' Both subreports, the header (0) and the footer (1), read the same logo table.
            rep.Subreports.Item(0).Database.Tables(0).SetDataSource(Application.Escola_Profissional.LogotiposRelatoriosDataTable)
            rep.Subreports.Item(1).Database.Tables(0).SetDataSource(Application.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' Text formulas are wrapped in single quotes so the report engine reads them as string
            ' literals.
            rep.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(Application.Escola_Profissional.NomeImpressao) & "'"
            rep.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(Nome_Curso) & "'"
            rep.Subreports.Item(0).DataDefinition.FormulaFields.Item("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(ID_Turma) & "'"
            rep.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & Session.AnoLectivoProfissional.AnoLectivoTexto & "'"
            rep.DataDefinition.FormulaFields.Item("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
            rep.Subreports.Item(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P028'"
            rep.Subreports.Item(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) & "'"
            rep.Subreports.Item(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & Application.Config_profissional.NomeEmpresaNosRelatorios & "'"
            ' Boolean formulas are concatenated without quotes, so the formula text is the literal
            ' True or False.
            rep.Subreports.Item(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = "" & Application.Config_profissional.MostraLicencaNosRelatorios & ""
            rep.Subreports.Item(1).DataDefinition.FormulaFields.Item("MostraDataImpressao").Text = "" & MostraDataImpressao & ""

            _pdf = rep.ExportToStream(DownloadContentType.Pdf.ToCrystalFormat).ToByteArray
            If _send Then SendFile(_pdf, "Sumarios_Por_Disciplina.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Sumarios_Por_Disciplina", ".pdf", DownloadContentType.Pdf))
        End Using
        Cursor = Cursors.Default
    End Sub

#End Region

End Class
