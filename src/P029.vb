' Builds a PDF comparing averages for the socio-cultural training component across the courses
' available in the current school year. There is no dialog, and a click runs Print directly. When
' the user is a course director, the course list is first trimmed to the courses that include one
' of that director's classes. The list is then wrapped in a DataSet and passed to the print
' service. The resulting table feeds the report, which is exported and then downloaded or
' published according to _send.
Imports EnsinoBasico.Reporting
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarServices.CrystalReportsExtensions

Public Class P029
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
#Region "Campos Privados"

    ''' <summary>
    ''' True sends the file to the browser, and False publishes it on the bus. Print(send) sets it
    ''' only for the duration of one call.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    Private ServicoImpressoes As New ImpressoesService
    Private ServicoCurso As New CursoService
    Private ServicoProfessor As New ProfessorService

#End Region

#Region "Construtor"

    Sub New(nomeMenu As String)

        'Identificação do Botão
        Me.NomeOriginalBotao = "P029"
        Dim servicoEscola = New EscolaService()
        Me.ButtonText = servicoEscola.DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P029") 'Nome a aparecer na Toolbar
        Me.ButtonToolTip = "Mapa Comparativo de Médias de Formação Sócio-Cultural" 'Título de quando corres o mouse por cima

        Me.SetActionToPrintClick(AddressOf Print)

    End Sub

#End Region

#Region "Propriedades de IAmReportButton"

    ''' <summary>
    ''' The flag is restored to True after the run, so a normal toolbar click always downloads.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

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

    ''' <summary>
    ''' All ReportDataNeeded values are False because the data comes only from the session's school
    ''' year and the course list.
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

    ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

#End Region

#Region "Impressão do mapa"

    Private Sub Print()

        ' _dt is replaced by the service result. The empty instance created here is never read.
        Dim _dt As New DataTable
        Dim _ds As New DataSet
        Dim _dtCursos As New DataTable

        Dim Session = SessionHelper.GetFromSession()
        Dim Application = ApplicationHelper.GetFromApplication()

        Cursor = Cursors.WaitCursor

        _dtCursos = ServicoCurso.PreencheCursosDisponiveisDataTable(Session.AnoLectivoProfissional.AnoLectivoInteiro, Application.Escola.ID, 2,
                                                                    Application.Config_profissional.AnoCurricular123)

        If (Session.User.E_DirectorCursoProfissional(0)) Then
            ' The director's classes are loaded once and compared against every course row below.
            Dim dRel As DataSet = ServicoProfessor.DaListaTurmasDirectorCurso(Session.User.IDProfessor, Session.AnoLectivoProfissional.AnoLectivoInteiro, False,
                                                                              Application.Config_profissional.AnoCurricular123)

            'Eliminar as turmas que não pertencem ao Director
            For Each row As DataRow In _dtCursos.Select()
                ' A course row is kept when any director class matches PK_Turma1, PK_Turma2 or
                ' PK_Turma3. For example, a director of class 57 keeps a row whose PK_Turma2 is 57
                ' and drops rows where none of the three equals 57.
                Dim SelectDT As Boolean = False
                For Each row1Rel As DataRow In dRel.Tables(0).Rows
                    If CInt(row1Rel("IDTurma")) = CInt(row("PK_Turma1")) _
                        Or CInt(row1Rel("IDTurma")) = CInt(row("PK_Turma2")) _
                        Or CInt(row1Rel("IDTurma")) = CInt(row("PK_Turma3")) Then
                        SelectDT = True
                        Exit For
                    End If
                Next row1Rel
                If Not SelectDT Then
                    ' The loop walks the array returned by Select() rather than Rows, so deleting
                    ' a row here does not change the collection being enumerated. Delete only
                    ' marks the row.
                    row.Delete()
                End If
            Next row
            ' AcceptChanges removes the rows marked deleted, so the service receives only the
            ' director's courses.
            _dtCursos.AcceptChanges()
        End If

        _ds.Tables.Add(_dtCursos)


        ' The print service works from the DataSet holding the course list and the school year,
        ' not from a single class.
        _dt = ServicoImpressoes.ImprimirMapaMediasFSC(_ds, Session.AnoLectivoProfissional.AnoLectivoInteiro)

        Using rep As New P029_Mapa_Comparativo_Medias()

            rep.Database.Tables(0).SetDataSource(_dt)
            rep.Subreports.Item(0).Database.Tables(0).SetDataSource(Application.Escola_Profissional.LogotiposRelatoriosDataTable)
            rep.Subreports.Item(1).Database.Tables(0).SetDataSource(Application.Escola_Profissional.LogotiposRelatoriosDataTable)

            rep.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(Application.Escola_Profissional.NomeImpressao) & "'"
            ' The school name is set both in the header subreport and in the main report, because
            ' each has its own NomeEscola formula.
            rep.DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(Application.Escola_Profissional.NomeImpressao) & "'"
            rep.Subreports.Item(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P029'"
            rep.Subreports.Item(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) & "'"
            rep.Subreports.Item(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & Application.Config_profissional.NomeEmpresaNosRelatorios & "'"
            ' The licensing flag is written without quotes so the formula holds the boolean
            ' literal.
            rep.Subreports.Item(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = "" & Application.Config_profissional.MostraLicencaNosRelatorios & ""

            _pdf = rep.ExportToStream(DownloadContentType.Pdf.ToCrystalFormat).ToByteArray
            ' The same PDF bytes are kept in _pdf whether they are downloaded or published.
            If _send Then SendFile(_pdf, "Comparativo_Medias.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Comparativo_Medias", ".pdf", DownloadContentType.Pdf))
        End Using
        Cursor = Cursors.Default
    End Sub

#End Region

End Class
