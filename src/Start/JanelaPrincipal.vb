' The start's main window: plays the part of the program's main menu around this module. The user
' picks the class (regular or professional) and the student, and on the page Escolhas the other
' selections (EscolhasDaSessao), which fill the session, and sees the report bars, regular and
' professional, filled with every report button that the build holds.
Imports System.Configuration
Imports System.Reflection
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.DALDTOs

Public Class JanelaPrincipal
    Inherits Form
    Implements InovarMais.Core.Bus.IHandle(Of Msg.ImprimeRelatorio)

    ''' <summary>The menu code under which the main window's bar keeps its buttons' visibility.</summary>
    Public Const CodigoMenu As Integer = 1

    Private ReadOnly _turmas As New ucSelectorTurmas()
    Private ReadOnly _alunos As New ListBox()
    Private ReadOnly _barraRegular As New BarraImpressoesBasico()
    Private ReadOnly _barraProfissional As New BarraImpressoesBasico()
    Private ReadOnly _estado As New Label()
    Private ReadOnly _escolhas As EscolhasDaSessao
    Private ReadOnly _vigia As IO.FileSystemWatcher

    Public Sub New()
        Text = "EnsinoBasico"
        Size = New Size(1200, 800)

        Dim esquerda As New Panel() With {.Dock = DockStyle.Left, .Width = 420}
        _turmas.Dock = DockStyle.Top
        _turmas.Height = 460
        _alunos.Dock = DockStyle.Fill
        _alunos.DisplayMember = "NomeAluno"
        esquerda.Controls.Add(_alunos)
        esquerda.Controls.Add(_turmas)

        Dim barras As New TabControl() With {.Dock = DockStyle.Fill}
        Dim regular As New TabPage("Regular")
        Dim profissional As New TabPage("Profissional")
        For Each barra In {_barraRegular, _barraProfissional}
            ' The window gives the bar its whole page: the buttons wrap onto as many rows as they need.
            barra.Dock = DockStyle.Fill
            Dim painel = CType(CType(barra, System.Windows.Forms.Control).Controls("FlowLayoutPanel1"), FlowLayoutPanel)
            painel.Dock = DockStyle.Fill
            painel.WrapContents = True
            painel.AutoScroll = True
        Next
        regular.Controls.Add(_barraRegular)
        profissional.Controls.Add(_barraProfissional)
        barras.TabPages.Add(regular)
        barras.TabPages.Add(profissional)
        ' The other selections that the host's screens made, on a page of their own.
        _escolhas = New EscolhasDaSessao(AddressOf PreencheBarras) With {.Dock = DockStyle.Fill}
        Dim escolhas As New TabPage("Escolhas")
        escolhas.Controls.Add(_escolhas)
        barras.TabPages.Add(escolhas)

        _estado.Dock = DockStyle.Bottom
        _estado.Height = 24

        ' The screens that the host's main menu opened (EcrasDoMenu).
        Dim menu As New System.Windows.Forms.MenuStrip()
        menu.Items.Add("Pesquisa de manuais", Nothing, Sub() EcrasDoMenu.AbrePesquisaManuais())
        Dim questionarios As New System.Windows.Forms.ToolStripMenuItem("Questionários")
        EcrasDoMenu.PreencheMenuQuestionarios(questionarios)
        AddHandler questionarios.DropDownOpening, Sub() EcrasDoMenu.PreencheMenuQuestionarios(questionarios)
        menu.Items.Add(questionarios)

        Controls.Add(barras)
        Controls.Add(esquerda)
        Controls.Add(_estado)
        Controls.Add(menu)

        AddHandler _alunos.SelectedIndexChanged, AddressOf EscolheuAluno

        ' What the host did with a finished file: it lands in the download folder, and the window says so.
        Dim pasta = PastaDownloads()
        IO.Directory.CreateDirectory(pasta)
        _vigia = New IO.FileSystemWatcher(pasta) With {.SynchronizingObject = Me, .EnableRaisingEvents = True}
        AddHandler _vigia.Created, Sub(s, e) _estado.Text = "Ficheiro escrito: " & e.FullPath
        AddHandler _vigia.Changed, Sub(s, e) _estado.Text = "Ficheiro escrito: " & e.FullPath

        AddHandler Hosts.AspPageBox.PaginaPedida, AddressOf ServePagina
        InovarMais.Core.Bus.MessageBus.Instance.Register(Me)
        ' A closed window stops watching the folder (its watcher's thread ends) and serving the pages.
        AddHandler Disposed, Sub()
                                 _vigia.Dispose()
                                 RemoveHandler Hosts.AspPageBox.PaginaPedida, AddressOf ServePagina
                             End Sub

        _turmas.Populate(AddressOf EscolheuTurmas, False, False)
        PreencheBarras()
    End Sub

    ''' <summary>
    ''' The host's pages: the preview page showed the file that the session holds for preview; the
    ''' start writes it to the download folder instead.
    ''' </summary>
    Private Sub ServePagina(sender As Object, e As EventArgs)
        Dim caixa = CType(sender, Hosts.AspPageBox)
        Dim sessao = SessionHelper.GetFromSession()
        If caixa.Path IsNot Nothing AndAlso caixa.Path.EndsWith("ShowPDF.aspx") AndAlso sessao.FilePreview IsNot Nothing Then
            IO.File.WriteAllBytes(IO.Path.Combine(PastaDownloads(), IO.Path.GetFileName(sessao.FileNamePreview)), sessao.FilePreview)
        End If
    End Sub

    ''' <summary>The request's session: the bus hands the window the reports that its buttons publish.</summary>
    Public ReadOnly Property Identity As String Implements InovarMais.Core.Bus.IIdentityible.Identity
        Get
            Return InovarMais.Core.Web.Sessions.CurrentSessionId()
        End Get
    End Property

    ''' <summary>What the host did with a report that a button publishes instead of sending it: the file lands in the download folder.</summary>
    Public Sub React(message As Msg.ImprimeRelatorio) Implements InovarMais.Core.Bus.IHandle(Of Msg.ImprimeRelatorio).React
        InovarMais.Core.Web.Downloads.SaveDownload(message.FileBytes, message.Name & message.Ext, message.Tipo)
    End Sub

    Public Shared Function PastaDownloads() As String
        Return IO.Path.GetFullPath(ConfigurationManager.AppSettings("PastaDownloads"))
    End Function

    ''' <summary>The name of the professional bar: its buttons are made for it, and the school's list of reports not to print is kept by it.</summary>
    Public Const NomeBarraProfissional As String = "Impressões"

    ''' <summary>
    ''' A new instance of every report button of the build (the bars dispose the ones they held), made
    ''' as the host made it for its bar; a button that another screen makes with its own data is not.
    ''' </summary>
    Public Shared Function BotoesDoBuild() As List(Of IAmReportButton)
        Return GetType(JanelaPrincipal).Assembly.GetTypes().Where(Function(x) GetType(IAmReportButton).IsAssignableFrom(x) AndAlso x.IsClass AndAlso Not x.IsAbstract).
            Select(AddressOf NovoBotao).Where(Function(b) b IsNot Nothing).ToList()
    End Function

    ''' <summary>
    ''' The button through its fullest constructor whose values the bar knows: the menu (bar) that holds
    ''' it for a text, the plain mode (False) for a switch, the regular school for an application, the
    ''' default for an optional value (a bare constructor may leave what the others set, as EB229's).
    ''' </summary>
    Public Shared Function NovoBotao(t As Type) As IAmReportButton
        Dim conhecido = Function(p As Reflection.ParameterInfo) p.IsOptional OrElse {GetType(String), GetType(Boolean), GetType(AppItem)}.Contains(p.ParameterType)
        Dim construtor = t.GetConstructors().Where(Function(c) c.GetParameters().All(conhecido)).OrderByDescending(Function(c) c.GetParameters().Length).FirstOrDefault()
        If construtor Is Nothing Then Return Nothing
        Return CType(construtor.Invoke(construtor.GetParameters().Select(Function(p) If(p.IsOptional, p.DefaultValue, If(p.ParameterType Is GetType(String), CObj(NomeBarraProfissional),
                                                                                         If(p.ParameterType Is GetType(AppItem), CObj(AppItem.EnsinoBasico), False)))).ToArray()), IAmReportButton)
    End Function

    Private Shared Function EProfissional(botao As IAmReportButton) As Boolean
        Return TypeOf botao Is ButtonReport_Profissional OrElse TypeOf botao Is ButtonReport_Profissional_Telerik
    End Function

    Private Sub PreencheBarras()
        Dim botoes = BotoesDoBuild()
        _barraRegular.PopulateForm(botoes.Where(Function(b) Not EProfissional(b)), CodigoMenu)
        _barraProfissional.PopulateForm(botoes.Where(AddressOf EProfissional), CodigoMenu, Nothing, ModalidadeDeEnsino.Profissional, NomeBarraProfissional)
    End Sub

    Private Sub EscolheuTurmas(turmas As List(Of DTOTurmas))
        Dim report = SessionHelper.GetFromSession().Report
        report.Turmas = turmas.ToDictionary(Function(t) t.PK_Turma, Function(t) t.NomeTurma)
        Dim turma = If(turmas.Count = 1, turmas(0), Nothing)
        report.FK_Turma = If(turma Is Nothing, 0, turma.PK_Turma)
        report.Nome_Turma = If(turma Is Nothing, "", turma.NomeTurma)
        report.FK_Aluno = 0
        report.FK_Matricula = 0
        report.AppItemTurma = If(turma Is Nothing, AppItem.EnsinoBasico, turma.AppItem_)

        _alunos.Items.Clear()
        If turma IsNot Nothing Then
            ' A professional class's students are those of the professional enrolments.
            For Each aluno In If(turma.ModalidadeEnsino_ = ModalidadeDeEnsino.Profissional, EscolhasDaSessao.TurmaProfissional(turma),
                                 (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout()).DaListaAlunosTurma(turma.PK_Turma, False))
                _alunos.Items.Add(aluno)
            Next
        End If
        _escolhas.Turma(turma)
        PreencheBarras()
    End Sub

    Private Sub EscolheuAluno(sender As Object, e As EventArgs)
        If _alunos.SelectedItem Is Nothing Then Return
        Dim aluno = CType(_alunos.SelectedItem, InovarServices.DALDTOs.DTOAlunoDaTurmaEDisciplina)
        Dim report = SessionHelper.GetFromSession().Report
        report.FK_Aluno = aluno.PK_Aluno
        report.FK_Matricula = aluno.FK_Matricula
        report.Matriculas = New Dictionary(Of Integer, Integer) From {{aluno.FK_Matricula, aluno.PK_Aluno}}
        _escolhas.Aluno(aluno)
        PreencheBarras()
    End Sub

End Class
