Imports InovarServices
Imports InovarServices.EnsinoBasico

''' <summary>A report button as the caller gives it to the bar: its name, levels and needed data are the bar's input.</summary>
Public Class BotaoDeTeste
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements IAmReportButton

    Private ReadOnly _nome As String
    Private ReadOnly _niveis As NivelEnsino()
    ''' <summary>
    ''' Has one entry for each ReportDataNeeded value.
    ''' </summary>
    Private ReadOnly _dados As Dictionary(Of ReportDataNeeded, Boolean)

    ''' <param name="niveis">Level names, comma separated.</param>
    ''' <param name="dados">The ReportDataNeeded flagged True, comma separated.</param>
    Public Sub New(nome As String, Optional niveis As String = "", Optional dados As String = "")
        _nome = nome
        ' Splits on commas, drops empty entries and parses each name as a NivelEnsino. "" gives an
        ' empty array and "Secundario" gives {Secundario}; a name that is not an enum member makes
        ' Enum.Parse throw.
        _niveis = niveis.Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(n) CType([Enum].Parse(GetType(NivelEnsino), n), NivelEnsino)).ToArray()
        ' Every ReportDataNeeded value becomes a key, True only when its name appears exactly in
        ' the list. "Aluno,AnoLectivo" flags those two, and "" flags none.
        _dados = [Enum].GetValues(GetType(ReportDataNeeded)).Cast(Of ReportDataNeeded)().ToDictionary(Function(d) d, Function(d) dados.Split(","c).Contains(d.ToString()))
    End Sub

    Public Overrides Function ToString() As String
        Return _nome
    End Function

    ''' <summary>
    ''' Both report names are the given name, which the settings rows and the school's exclusions
    ''' are matched against here.
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return _nome
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return _nome
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return _niveis
        End Get
    End Property
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Return _dados
        End Get
    End Property
    ''' <summary>
    ''' Gives no file and prints nothing, so the tests can check only where the bar places and shows
    ''' the button.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Nothing
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    End Sub
End Class

Public Class BarraImpressoesTests
    Implements IDisposable

    Private Const Menu As Integer = 9100

    ''' <summary>
    ''' The session's class (2024, 1st cycle) and the student, enrolled only in a 2023 secondary
    ''' class; a settings row of the menu hides OCULTO; the school excludes P005 and EXCLUIDO from BarraP.
    ''' </summary>
    Public Sub New()
        ' Limpa runs before the inserts because they use fixed keys that an interrupted run may
        ' have left behind.
        Arranque.CriaContexto()
        Limpa()
        ' Class 9101 is the 2024 first cycle and 9102 the 2023 secondary; the levels are passed as
        ' their integer values.
        Executa("INSERT INTO turma (pk_turma, anolectivo, fk_nivelensino) VALUES (9101, 2024, @p0), (9102, 2023, @p1)", CInt(NivelEnsino.PrimeiroCiclo), CInt(NivelEnsino.Secundario))
        Executa("INSERT INTO matricula (pk_matricula, fk_aluno, fk_turma) VALUES (9101, 9100, 9102)")
        Executa("INSERT INTO botaoimpressaomenu (fk_menu, nomebotao, visivel) VALUES (@p0, 'OCULTO', false), (@p0, 'VISIVEL', true)", Menu)
        Executa("INSERT INTO relatorionaoimprimir (fk_escola, nomebarra, nomerelatorio) VALUES (1, 'BarraP', 'P005'), (1, 'BarraP', 'EXCLUIDO')")
        ' The session's report points at class 9101 and student 9100 in 2024, which the bar reads
        ' when it places buttons.
        Dim sessao = SessionHelper.GetFromSession()
        sessao.Report.FK_Turma = 9101
        sessao.Report.FK_Aluno = 9100
        sessao.AnoLectivo.Inteiro = 2024
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Limpa()
    End Sub

    Private Shared Sub Limpa()
        Executa("DELETE FROM turma WHERE pk_turma IN (9101, 9102)")
        Executa("DELETE FROM matricula WHERE pk_matricula = 9101")
        Executa("DELETE FROM botaoimpressaomenu WHERE fk_menu = @p0", Menu)
        Executa("DELETE FROM relatorionaoimprimir WHERE nomebarra = 'BarraP'")
    End Sub

    ''' <summary>Fills a bar shown in a window (a control's Visible counts its parents) and hands it to the check.</summary>
    Private Shared Sub Preenche(botoes As IAmReportButton(), modalidade As ModalidadeDeEnsino, verifica As Action, Optional mostrar As List(Of String) = Nothing)
        ' The bar is added to a shown form so that each button's Visible reflects its parents.
        ' Using disposes both the form and the bar after the check.
        Using janela As New System.Windows.Forms.Form(), barra As New BarraImpressoesBasico()
            ' "BarraP" is the bar name the school's exclusion rows carry.
            barra.PopulateForm(botoes, Menu, mostrar, modalidade, "BarraP")
            janela.Controls.Add(barra)
            janela.Show()
            verifica()
        End Using
    End Sub

    <Fact>
    Public Sub PopulateForm_poe_os_botoes_do_nivel_e_mostra_os_que_as_definicoes_mostram()
        ' VISIVEL has a visible row and OCULTO a hidden one. SEMREGISTO has no row and is still
        ' shown.
        Dim visivel As New BotaoDeTeste("VISIVEL"), oculto As New BotaoDeTeste("OCULTO"), semRegisto As New BotaoDeTeste("SEMREGISTO")
        ' OUTRONIVEL is neither first cycle nor secondary, so it is left out of the bar. PEDIDO
        ' has the same level but is named in the list to show, and it is shown.
        Dim outroNivel As New BotaoDeTeste("OUTRONIVEL", "TerceiroCiclo", "Turma"), pedido As New BotaoDeTeste("PEDIDO", "TerceiroCiclo", "Turma")

        Preenche({visivel, oculto, semRegisto, outroNivel, pedido}, ModalidadeDeEnsino.Regular,
                 Sub()
                     Assert.True(visivel.Visible)
                     Assert.False(oculto.Visible)
                     Assert.True(semRegisto.Visible)
                     Assert.Null(outroNivel.Parent)
                     Assert.True(pedido.Visible)
                 End Sub, New List(Of String) From {"PEDIDO"})
    End Sub

    ''' <summary>
    ''' The rows show that a button with no level is placed, as is one with the class's first cycle.
    ''' One with only the student's secondary level is placed when it needs Aluno, but not with
    ''' Turmas or when it also needs AnoLectivo.
    ''' </summary>
    <Theory>
    <InlineData("", "Turma", True)>
    <InlineData("Secundario", "", True)>
    <InlineData("PrimeiroCiclo", "Turma", True)>
    <InlineData("Secundario", "Turmas", False)>
    <InlineData("Secundario", "Aluno", True)>
    <InlineData("Secundario", "Aluno,AnoLectivo", False)>
    <InlineData("PrimeiroCiclo", "Alunos,AnoLectivo", True)>
    <InlineData("TerceiroCiclo", "Aluno", False)>
    Public Sub PopulateForm_so_poe_o_botao_com_um_nivel_da_turma_ou_do_aluno(niveis As String, dados As String, posto As Boolean)
        Dim botao As New BotaoDeTeste("EBX", niveis, dados)
        ' Being placed means the button got a parent in the bar.
        Preenche({botao}, ModalidadeDeEnsino.Regular, Sub() Assert.Equal(posto, botao.Parent IsNot Nothing))
    End Sub

    <Fact>
    Public Sub PopulateForm_profissional_esconde_os_relatorios_que_a_escola_exclui()
        Dim p005 As New P005("BarraP"), p008 As New P008("BarraP"), excluido As New BotaoDeTeste("EXCLUIDO", "TerceiroCiclo", "Turma")

        ' In the professional modality the school's rows hide P005 and EXCLUIDO, while P008 stays
        ' shown.
        Preenche({p005, p008, excluido}, ModalidadeDeEnsino.Profissional,
                 Sub()
                     Assert.False(p005.Visible)
                     Assert.True(p008.Visible)
                     Assert.False(excluido.Visible)
                 End Sub)
    End Sub

    ''' <summary>The start makes each button as the host did for its bar, and leaves those that other screens make with their data.</summary>
    <Fact>
    Public Sub O_arranque_faz_cada_botao_com_os_valores_que_a_barra_conhece()
        ' The start builds EB014 and P002 but not MLC.
        Dim botoes = JanelaPrincipal.BotoesDoBuild()

        Assert.Contains(botoes, Function(b) TypeOf b Is EB014)
        Assert.Contains(botoes, Function(b) TypeOf b Is P002)
        Assert.DoesNotContain(botoes, Function(b) TypeOf b Is MLC)
    End Sub

End Class
