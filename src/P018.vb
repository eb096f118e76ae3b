Imports Relatorios.Profissional
Imports Gizmox.WebGUI.Forms

Public Class P018

    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    ''' <summary>
    ''' Output flag handed to PublishWithFileName. It starts as True and is overwritten only by
    ''' Print(send), so a later publish reuses the value from the most recent Print(send) call.
    ''' </summary>
    Private _send As Boolean = True
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    ''' <summary>
    ''' Class id resolved in Print and read again in ImprimeMapa, so ImprimeMapa depends on Print
    ''' having run first for the current school year.
    ''' </summary>
    Private IDTurma As Integer = 0

    ''' <summary>
    ''' The button caption comes from the school service, keyed by the menu name and the report code
    ''' "P018". The tooltip is fixed text and also serves as the long report name.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)

        Me.NomeOriginalBotao = "P018"

        MyBase.ButtonText = (New InovarProfissionalDAL.DAL.EscolaService()).DevolveNomeRelatorioComCertificado(nomeMenu,
                                                                                                          Me.NomeOriginalBotao,
                                                                                                          "P018")

        MyBase.ButtonToolTip = "Relação de Alunos com Módulos Em Atraso/Por Disciplina"

        SetActionToPrintClick(AddressOf Print)

    End Sub

    ''' <summary>
    ''' Stores the output flag before starting the selection flow, so the publish step triggered
    ''' later by the student form uses this value rather than the default.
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
    ''' Every value of ReportDataNeeded maps to False, so this report asks for no extra input data.
    ''' Enum members added later are also reported as not needed, without any change here.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim _needed As New Dictionary(Of ReportDataNeeded, Boolean)()
            For Each _value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                _needed(_value) = False
            Next
            Return _needed
        End Get
    End Property

    ''' <summary>
    ''' Declares the primary level as the only teaching level for this report.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Primario}
        End Get
    End Property

    ''' <summary>
    ''' Bytes from the last publish. The field stays Nothing until ImprimeMapa publishes
    ''' successfully, and it holds spreadsheet bytes, not PDF bytes, when Excel output was chosen.
    ''' </summary>
    Dim _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


    ''' <summary>
    ''' Finds the class for the session's current school year, then opens the student list in P018
    ''' mode. The handler is attached before ShowDialog so that the form's EscolheuAlunos event
    ''' reaches ImprimeMapa.
    ''' </summary>
    Private Sub Print()

        Dim Session = SessionHelper.GetFromSession

        IDTurma = Session.ReportProfissional.GetIdTurmaPeloAnoLetivo(Session.AnoLectivoProfissional.AnoLectivoTexto)

        Dim frm = New JListaAlunosTurmaProfissional With {.idTurma = IDTurma, .mapaP018 = True}
        frm.PopulateForm()

        AddHandler frm.EscolheuAlunos, AddressOf ImprimeMapa
        frm.ShowDialog()

    End Sub

    ''' <summary>
    ''' Handler for the student form's selection. It receives the chosen enrolments plus four option
    ''' flags, and the flags go unchanged into GeraReport.
    ''' </summary>
    Private Sub ImprimeMapa(ByVal ListaMatriculas As List(Of InovarProfissionalDAL.DALDTOs.DTOListaAlunosDirectorTurma),
                            ByVal SoAlunosSituacaoX As Boolean, ByVal ImprimeAlunoPorFolha As Boolean, ByVal ImpExcel As Boolean, ByVal ModulosAnosAnteriores As Boolean)

        Dim LIDAlunos As New List(Of Integer)

        Dim _application As ApplicationHelper = ApplicationHelper.GetFromApplication

        Dim SH = SessionHelper.GetFromSession

        ' When the selection is empty, the id list is passed through empty rather than stopping
        ' here, so GeraReport and the query service decide what that means.
        If ListaMatriculas.Count > 0 Then

            For Each itm In ListaMatriculas
                LIDAlunos.Add(itm.FK_Aluno)
            Next

        End If

        ' The wait cursor is reset on both exits below: the no-data warning and the end after
        ' publishing.
        Me.Cursor = Cursors.WaitCursor

        Dim _report As P18 = GeraReport(LIDAlunos, SoAlunosSituacaoX, ImprimeAlunoPorFolha, ImpExcel, ModulosAnosAnteriores,
                                        IDTurma, _application.Config_profissional.AnoCurricular123,
                                        _application.Escola.ID, _application.Config_profissional.ConfigOrdemNAturalModulos,
                                        SH.AnoLectivoProfissional.AnoLectivoTexto
                                        )

        ' Nothing from GeraReport means the query returned zero rows. The user is warned instead
        ' of receiving an empty file.
        If _report Is Nothing Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem alunos com módulos em atraso.", "Impressões")
            Exit Sub
        End If

        ' Both branches use the same base file name and differ only in content type and extension.
        If ImpExcel Then
            _pdf = PublishWithFileName(_report, _send, InovarMais.Core.Shared.DownloadContentType.Excel, ".xls", "Alunos_com_Modulos_Atraso")
        Else
            _pdf = PublishWithFileName(_report, _send, InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", "Alunos_com_Modulos_Atraso")
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds the report without any UI, so it can be called with explicit parameters. It runs the
    ''' overdue-modules query, stops with Nothing on an empty result, fills the header from class
    ''' and course lookups, maps each row, then attaches the rows sorted by student name.
    ''' </summary>
    Public Function GeraReport(ByVal LIDAlunos As List(Of Integer), ByVal SoAlunosSituacaoX As Boolean,
                               ByVal ImprimeAlunoPorFolha As Boolean, ByVal ImpExcel As Boolean, ByVal ModulosAnosAnteriores As Boolean,
                               ByVal FKTurma As Integer, ByVal AnoCurricular123 As Boolean, ByVal IdEscola As Integer,
                               ByVal ConfigOrdemNAturalModulos As Boolean, ByVal AnoLectivoTexto As String) As P18

        Dim dt = ServicoImpressoes.ImprimirRelacaoAlunosModuloAtraso(FKTurma, IdEscola, ConfigOrdemNAturalModulos,
                                                                     SoAlunosSituacaoX, LIDAlunos, False, ModulosAnosAnteriores
                                                                )

        ' Devolve NULL se datatable estiver vazio
        If dt.Rows.Count = 0 Then Return Nothing

        Dim NomeTurma = ServicoTurma.DaNomeDaTurma(FKTurma, AnoCurricular123)
        Dim NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(FKTurma)

        ' If(x, "") replaces a Nothing course span or school year with an empty string before it
        ' reaches the header. The course and class names are passed as returned.
        Dim _init As New P18.Construtor With {.AnoInicioFim = If(ServicoTurma.DaAnoInicioFimCurso(FKTurma), ""),
                                              .AnoLetivo = If(AnoLectivoTexto, ""),
                                              .NomeCurso = NomeCurso,
                                              .NomeMod = "Mod. P018",
                                              .NomeTurma = NomeTurma
                                              }

        ' Controls whether each student is printed on a separate page.
        Dim _cfg As New P18.Configuracao With {.AlunoPorPagina = ImprimeAlunoPorFolha}

        Dim _report As New P18(_init, _cfg)

        Dim Lista As New List(Of P18.Formula)

        ' Each row becomes one Formula with the discipline, the student and up to seventeen
        ' overdue-module columns. A student appears once for each discipline row the query
        ' returns.
        For Each row As DataRow In dt.Rows

            Dim Item = New P18.Formula

            Item.Disciplina = InovarMais.Core.Extensions.Data.DataRows.Try(row, "Disciplina")
            Item.IDDisciplina = InovarMais.Core.Extensions.Data.DataRows.Try(row, "IDDisciplina")
            Item.Nome = InovarMais.Core.Extensions.Data.DataRows.Try(row, "Nome")
            Item.NumProcesso = InovarMais.Core.Extensions.Data.DataRows.Try(row, "NumProcesso")
            Item.ModuloAtraso1 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso1")
            Item.ModuloAtraso2 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso2")
            Item.ModuloAtraso3 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso3")
            Item.ModuloAtraso4 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso4")
            Item.ModuloAtraso5 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso5")
            Item.ModuloAtraso6 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso6")
            Item.ModuloAtraso7 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso7")
            Item.ModuloAtraso8 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso8")
            Item.ModuloAtraso9 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso9")
            Item.ModuloAtraso10 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso10")
            Item.ModuloAtraso11 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso11")
            Item.ModuloAtraso12 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso12")
            Item.ModuloAtraso13 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso13")
            Item.ModuloAtraso14 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso14")
            Item.ModuloAtraso15 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso15")
            Item.ModuloAtraso16 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso16")
            Item.ModuloAtraso17 = InovarMais.Core.Extensions.Data.DataRows.Try(row, "ModuloAtraso17")

            Lista.Add(Item)

        Next

        ' LINQ Order By is stable. So rows with the same Nome, for example one student with three
        ' discipline rows, stay together in their original query order.
        Dim listaordenada = From L In Lista Order By L.Nome

        _report.AddSource(listaordenada)

        Return _report


    End Function

End Class
