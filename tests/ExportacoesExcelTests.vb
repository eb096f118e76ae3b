Imports System.Windows.Forms
Imports InovarServices.StudentsBox

''' <summary>
''' The Excel exports, statistics and charts: each writes the table that its screen left in the session,
''' or the rows of the chosen class, into the file it prints.
''' </summary>
Public Class ExportacoesExcelTests
    Implements IDisposable

    ''' <summary>
    ''' Made anew with each test instance and disposed in Dispose, so every test works with its own
    ''' AlunoNaTurma.
    ''' </summary>
    Private ReadOnly _turma As New AlunoNaTurma()
    ''' <summary>
    ''' Taken from AlunoNaTurma, so Tabela's row and the assertions use the same name.
    ''' </summary>
    Private Const Nome As String = AlunoNaTurma.Nome

    Public Sub Dispose() Implements IDisposable.Dispose
        _turma.Dispose()
    End Sub

    ''' <summary>The text of every part of the workbook (a zip) joined.</summary>
    Public Shared Function TextoDoLivro(livro As Byte()) As String
        ' A missing workbook fails here as an assertion, before MemoryStream could throw on
        ' Nothing.
        Assert.NotNull(livro)
        Using zip As New IO.Compression.ZipArchive(New IO.MemoryStream(livro))
            ' Every entry is decoded as text and joined. Searching the joined text finds a value
            ' whether it sits in the sheet or in another part of the package.
            Return String.Concat(zip.Entries.Select(Function(e) New IO.StreamReader(e.Open()).ReadToEnd()))
        End Using
    End Function

    ''' <summary>The workbook's text: the one the button writes to the downloads folder under the name, or else its PDF property.</summary>
    Public Shared Function LivroDe(botao As IAmReportButton, ficheiro As String) As String
        ' Nothing selects buttons that keep the workbook in their PDF property. A name selects
        ' buttons that write a file to the downloads folder.
        If ficheiro Is Nothing Then
            botao.Print(False)
            Return TextoDoLivro(botao.PDF)
        End If
        Dim caminho = IO.Path.Combine(InovarMais.Core.Web.Downloads.DownloadFolder(), ficheiro)
        ' Removing any earlier file first means the bytes read can only come from this Print.
        IO.File.Delete(caminho)
        botao.Print(False)
        Try
            Return TextoDoLivro(IO.File.ReadAllBytes(caminho))
        Finally
            IO.File.Delete(caminho)
        End Try
    End Function

    ''' <summary>Clicks the control named so in the dialog.</summary>
    Public Shared Sub ClicaEm(janela As Form, nome As String)
        ' First throws InvalidOperationException when the dialog has no Button with that name,
        ' which fails the test.
        Descendentes(janela).OfType(Of Button)().First(Function(c) c.Name = nome).PerformClick()
    End Sub

    ''' <summary>Sets a property (of the session's report, or a shared one of the type) for the action and puts the old value back.</summary>
    Private Shared Sub ComValor(dono As Object, tipo As Type, propriedade As String, valor As Object, acao As Action)
        ' GetProperty by name finds public properties only. A name that matches none leaves p
        ' Nothing, and the next line throws. For a shared property the owner passed is Nothing.
        Dim p = tipo.GetProperty(propriedade)
        ' The old value is kept so the session or shared state is not left holding the test table
        ' for later tests.
        Dim antes = p.GetValue(dono)
        p.SetValue(dono, valor)
        Try
            acao()
        Finally
            ' Restored in Finally, so the value returns even when the action's assertion fails.
            p.SetValue(dono, antes)
        End Try
    End Sub

    Private Shared Function Tabela() As DataTable
        ' One row: the name in a text column and 14.5 in a Double column, enough for each export
        ' to write the name into its workbook.
        Dim t As New DataTable("Estatistica")
        t.Columns.Add("Aluno")
        t.Columns.Add("Media", GetType(Double))
        t.Rows.Add(Nome, 14.5)
        Return t
    End Function

    <Theory>
    <InlineData(GetType(EXCQAP1), "Reporting_DataTable_Mapa_CQAP1", Nothing)>
    <InlineData(GetType(EXCQAP2), "Reporting_DataTable_Mapa_CQAP2", Nothing)>
    <InlineData(GetType(EXCQAP3), "Reporting_DataTable_Mapa_CQAP3", Nothing)>
    <InlineData(GetType(EXCQAP4), "Reporting_DataTable_Mapa_CQAP4", Nothing)>
    <InlineData(GetType(EXDisciplinaAno), "Reporting_DataTableNegativasDisciplinaAno", Nothing)>
    <InlineData(GetType(EXEstatisticaAlunoSec), "Reporting_DataTable_Estatistica_AlunosSec", Nothing)>
    <InlineData(GetType(EXEstatisticaDisciplina), "Reporting_DataTable_Estatistica_Disciplinas", Nothing)>
    <InlineData(GetType(EXEstatisticaDocente), "Reporting_DataTable_Estatistica_Docente", Nothing)>
    <InlineData(GetType(EXEstatisticaTurmaDisciplinaSec), "Reporting_DataTable_Estatistica_TurmaDisciplina", Nothing)>
    <InlineData(GetType(EXQH1), "Reporting_DataTable_Mapa_QH1", Nothing)>
    <InlineData(GetType(EXQH2), "Reporting_DataTable_Mapa_QH2", Nothing)>
    <InlineData(GetType(EXQTR5), "Reporting_DataTable_Mapa_QTR5", Nothing)>
    <InlineData(GetType(EXQTU1), "Reporting_DataTable_Mapa_QTU1", Nothing)>
    <InlineData(GetType(EXQTU2), "Reporting_DataTable_Mapa_QTU2", Nothing)>
    <InlineData(GetType(EXQTU3), "Reporting_DataTable_Mapa_QTU3", Nothing)>
    <InlineData(GetType(EXQTU4), "Reporting_DataTable_Mapa_QTU4", Nothing)>
    <InlineData(GetType(EXMonitorizacaoCriteriosAlunos), "MonitorizacaoCriteriosAlunosToExcel", Nothing)>
    <InlineData(GetType(EXMonitorizacaoCriteriosDisciplinas), "MonitorizacaoCriteriosDisciplinasToExcel", Nothing)>
    <InlineData(GetType(EXMonitorizacaoCriteriosDocentes), "MonitorizacaoCriteriosDocentesToExcel", Nothing)>
    <InlineData(GetType(EXPropostas), "PropostasToExcel", Nothing)>
    Public Sub Exportacao_guarda_a_tabela_da_sessao_num_livro_Excel(botao As Type, propriedade As String, ficheiro As String)
        ' Each property name is looked up on the runtime type of the session's report object.
        Dim report = SessionHelper.GetFromSession().Report
        ' Every InlineData row passes Nothing for the file, so LivroDe reads the workbook from the
        ' button's PDF property.
        ComValor(report, report.GetType(), propriedade, Tabela(),
                 Sub() Assert.Contains(Nome, LivroDe(CType(Activator.CreateInstance(botao), IAmReportButton), ficheiro)))
    End Sub

    ''' <summary>After a print that keeps the bytes, the user's click on the button downloads the map again.</summary>
    <Fact>
    Public Sub EXQH2_depois_de_Print_False_o_clique_descarrega_o_mapa()
        Dim report = SessionHelper.GetFromSession().Report
        Dim pasta = InovarMais.Core.Web.Downloads.DownloadFolder()
        ComValor(report, report.GetType(), "Reporting_DataTable_Mapa_QH2", Tabela(),
                 Sub()
                     Dim botao As New EXQH2()
                     ' The first print keeps the bytes. Files matching MAPAQH2(* are then cleared,
                     ' so the count after the click only sees what the click itself downloads.
                     CType(botao, IAmReportButton).Print(False)
                     Array.ForEach(IO.Directory.GetFiles(pasta, "MAPAQH2(*"), AddressOf IO.File.Delete)
                     ' btPrint is a child Button inside the EXQH2 control, found among its
                     ' descendants.
                     Descendentes(botao).OfType(Of Button)().First(Function(c) c.Name = "btPrint").PerformClick()
                     Dim ficheiros = IO.Directory.GetFiles(pasta, "MAPAQH2(*")
                     ' The files are deleted before asserting, so none is left behind even when
                     ' the count is wrong. Single then requires exactly one download from one
                     ' click.
                     Array.ForEach(ficheiros, AddressOf IO.File.Delete)
                     Assert.Single(ficheiros)
                 End Sub)
    End Sub

    ''' <summary>The exports whose table the statistics screens keep in the session through ReportingHelper.</summary>
    <Theory>
    <InlineData(GetType(EXDisciplinasEscola), "DisciplinasPrograma")>
    <InlineData(GetType(EXEstatisticaExAluno), "Reporting_DataTable_Estatistica_AlunoEX")>
    <InlineData(GetType(EXEstatisticaExGlobal), "Reporting_DataTable_Estatistica_GlobalEX")>
    <InlineData(GetType(EXEstatisticaExcelencia), "Reporting_DataTable_Estatistica_Excelencia")>
    Public Sub Exportacao_guarda_a_tabela_do_ReportingHelper_num_livro_Excel(botao As Type, propriedade As String)
        ' Nothing is the owner because these properties are shared members of ReportingHelper.
        ComValor(Nothing, GetType(ReportingHelper), propriedade, Tabela(),
                 Sub() Assert.Contains(Nome, LivroDe(CType(Activator.CreateInstance(botao), IAmReportButton), Nothing)))
    End Sub

    ''' <summary>The maps made by their screen with the function that gives the table.</summary>
    <Theory>
    <InlineData(GetType(EXQTR1))>
    <InlineData(GetType(EXQTR2))>
    <InlineData(GetType(EXQTR3))>
    <InlineData(GetType(EXQTR4))>
    Public Sub Mapa_guarda_a_tabela_que_o_ecra_lhe_da(botao As Type)
        ' AddressOf turns Tabela into the Func the button receives in its constructor, as its
        ' screen would pass its own function.
        Dim dados As Func(Of DataTable) = AddressOf Tabela
        Assert.Contains(Nome, LivroDe(CType(Activator.CreateInstance(botao, dados), IAmReportButton), Nothing))
    End Sub

    ''' <summary>The generic export, made by a screen with the function that writes its workbook, prints what the function gives.</summary>
    <Fact>
    Public Sub EXGenerico_imprime_o_livro_que_o_ecra_gera()
        ' Gerador builds a new xlsx from Tabela. Name, extension and content type describe the
        ' file that Print publishes.
        Dim conf As New EXGenerico.Configuracao With {.NomeFicheiro = "Lista", .ExtensaoFicheiro = ".xlsx", .Tipo = InovarMais.Core.Shared.DownloadContentType.xlsx,
                                                      .Gerador = Function() InovarMais.Core.Extensions.ExcelExport.ExportToNewXLSXByteArrayExcel(Tabela())}
        ' Impresso captures what the button publishes on the bus, without going through TextoDe,
        ' which would decode the zip as UTF-8.
        Dim impresso As New Impresso()
        InovarMais.Core.Bus.MessageBus.Instance.Register(impresso)
        Try
            CType(New EXGenerico(conf), IAmReportButton).Print(False)
        Finally
            InovarMais.Core.Bus.MessageBus.Instance.Unregister(impresso)
        End Try
        ' The extension published is the one given in the configuration.
        Assert.Equal(".xlsx", impresso.Extensao)
        Assert.Contains(Nome, TextoDoLivro(impresso.Ficheiro))
    End Sub

    <Fact>
    Public Sub EXBasico_exporta_as_estatisticas_por_disciplina_de_cada_turma()
        ' lRates is keyed by the label text. The label must appear in the workbook, as the
        ' assertion below checks.
        Dim linha As New LinhaQuadroEstatisticaDiscipline With {.Year = "5", .Classe = "TT", .Discipline = "Matemática Quitéria", .NumAlunos = 1, .NumPositives = 1}
        linha.lRates("Nível 4") = 1
        ' A shared list on SessionHelperGraficosTelerik, swapped for a one-line list and restored
        ' by ComValor.
        ComValor(Nothing, GetType(SessionHelperGraficosTelerik), "DisciplinaTurmaBasico", New List(Of LinhaQuadroEstatisticaDiscipline) From {linha},
                 Sub()
                     Dim texto = LivroDe(New EXBasico(), Nothing)
                     Assert.Contains("Matemática Quitéria", texto)
                     Assert.Contains("Nível 4", texto)
                 End Sub)
    End Sub

    <Fact>
    Public Sub EXSecundario_exporta_as_estatisticas_por_disciplina_de_cada_turma()
        Dim linha As New LinhaQuadroEstatisticaDisciplinaSecundario With {.Year = "10", .Classe = "TT", .Discipline = "Filosofia Quitéria", .NumAlunos = 1, .NumPositives = 1}
        ComValor(Nothing, GetType(SessionHelperGraficosTelerik), "DisciplinaTurmaSecundario", New List(Of LinhaQuadroEstatisticaDisciplinaSecundario) From {linha},
                 Sub() Assert.Contains("Filosofia Quitéria", LivroDe(New EXSecundario(), Nothing)))
    End Sub

    <Fact>
    Public Sub EXBlocos_exporta_os_blocos_com_as_turmas()
        Dim blocos = SessionHelper.GetFromSession().Report.Blocos
        ' Each block is a formula paired with its list of classes and schools.
        blocos.Add(Tuple.Create(New Relatorios.Alunos.EB171.Formula With {.NomeBloco = "Bloco Quitéria"},
                                New List(Of Relatorios.Alunos.EB171.TurmaEscola) From {New Relatorios.Alunos.EB171.TurmaEscola With {.Turma = "TT", .Escola = "Escola T5"}}))
        Try
            Dim texto = LivroDe(New EXBlocos(), Nothing)
            Assert.Contains("Bloco Quitéria", texto)
            ' The export writes each class and its school joined as "class - school".
            Assert.Contains("TT - Escola T5", texto)
        Finally
            ' Clear in Finally empties the session's Blocos list whether or not the assertions
            ' pass.
            blocos.Clear()
        End Try
    End Sub

    ''' <summary>With no table left by the screen the export only warns.</summary>
    <Theory>
    <InlineData(GetType(EXBlocos))>
    <InlineData(GetType(EXMonitorizacaoCriteriosAlunos))>
    <InlineData(GetType(EXMonitorizacaoCriteriosDisciplinas))>
    <InlineData(GetType(EXMonitorizacaoCriteriosDocentes))>
    <InlineData(GetType(EXPropostas))>
    <InlineData(GetType(GraficoImg))>
    Public Sub Exportacao_sem_registos_avisa(botao As Type)
        ' GraficoImg's constructor takes one Boolean, here False. The other types are built with
        ' an empty argument array, so their parameterless constructors are used.
        Dim b = CType(Activator.CreateInstance(botao, If(botao Is GetType(GraficoImg), {CObj(False)}, {})), IAmReportButton)
        ' StartsWith lets the warning go on with further text after the fixed opening.
        Assert.StartsWith("Não existem registos para imprimir", AvisoDe(Sub() b.Print(False)))
    End Sub

    <Fact>
    Public Sub GraficoImg_imprime_o_grafico_em_PDF_com_o_titulo()
        ' A 4×4 PNG stands as the chart's image bytes, enough for GraficoImg to build its PDF.
        Dim imagem As New IO.MemoryStream()
        Using bmp As New Drawing.Bitmap(4, 4)
            bmp.Save(imagem, Drawing.Imaging.ImageFormat.Png)
        End Using
        SessionHelperGraficosTelerik.CurrentChartStream = imagem.ToArray()
        SessionHelperGraficosTelerik.CurrentChartTitle = "Gráfico Quitéria"
        Try
            Dim texto As String = Nothing
            ' While TextoDe prints, the options dialog that opens is answered by clicking btnSave,
            ' letting the print go on.
            AoAbrir(Function(f) TypeOf f Is JEscolheOpcoesGraficos, Sub(f) ClicaEm(f, "btnSave"),
                    Sub() texto = Impresso.TextoDe(New GraficoImg()))
            Assert.Contains("Gráfico Quitéria", texto)
        Finally
            ' The shared chart values are cleared in Finally, so later tests start without this
            ' image or title.
            SessionHelperGraficosTelerik.CurrentChartStream = Nothing
            SessionHelperGraficosTelerik.CurrentChartTitle = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub EB019_imprime_a_relacao_da_turma_com_o_aluno()
        Dim texto As String = Nothing
        ' Same pattern: the EB019 options dialog is confirmed with btnSave while TextoDe waits on
        ' the print.
        AoAbrir(Function(f) TypeOf f Is JOpcoesEB019, Sub(f) ClicaEm(f, "btnSave"),
                Sub() texto = Impresso.TextoDe(New EB019()))
        Assert.Contains(Nome, texto)
    End Sub

End Class
