''' <summary>The Angolan sheets AO_15F, AO_27a_2021 and AO_27b_2021 and the report card EB100, each through its own print path.</summary>
Public Class BotoesPautasAngolanasEBoletimTests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()

    Public Sub Dispose() Implements IDisposable.Dispose
        Executa("UPDATE turma SET fk_ano = NULL WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Executa("UPDATE matricula SET ensinoarticulado = false WHERE pk_matricula = @p0", AlunoNaTurma.Id)
        _turma.Dispose()
    End Sub

    Private Shared Sub AnoDaTurma(ano As Integer)
        Executa("UPDATE turma SET fk_ano = @p1 WHERE pk_turma = @p0", AlunoNaTurma.Id, ano)
    End Sub

    ''' <summary>The Angolan class sheets, built in a background task after the options dialog: the file lists the class's student.</summary>
    <Theory>
    <InlineData(GetType(AO_15F))>
    <InlineData(GetType(AO_27a_2021))>
    <InlineData(GetType(AO_27b_2021))>
    Public Sub Pauta_angolana_imprime_o_aluno(tipo As Type)
        BotoesEB003AteEB050Tests.ImprimeCom(tipo, AlunoNaTurma.Nome)
    End Sub

    ''' <summary>AO_15F's final sheet marks the pre-school classes (years PRE, J1, J2) and no other.</summary>
    <Theory>
    <InlineData(InovarServices.Angola.DTurma.PRE, "valor22: True")>
    <InlineData(InovarServices.Angola.DTurma.J2, "valor22: True")>
    <InlineData(5, "valor22: False")>
    Public Sub AO_15F_marca_as_turmas_do_pre_escolar(ano As Integer, marca As String)
        AnoDaTurma(ano)
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(AO_15F)), avisos)
        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains(marca, texto)
    End Sub

    ''' <summary>EB100's renewal form prints for the 9th year, a CEF year and a vocational year of the 3rd cycle, with the articulated teaching asked.</summary>
    <Theory>
    <InlineData(InovarServices.EnsinoBasico.Ano._9Ano)>
    <InlineData(43)>
    <InlineData(InovarServices.EnsinoBasico.Ano.PreVocacional1No)>
    Public Sub EB100_imprime_o_boletim_do_aluno(ano As Integer)
        AnoDaTurma(ano)
        Executa("UPDATE matricula SET ensinoarticulado = true WHERE pk_matricula = @p0", AlunoNaTurma.Id)
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB100)), avisos,
            Sub(f) Descendentes(f).OfType(Of PreImpressao_ComEnsinoArticulado)().SelectMany(Function(c) Descendentes(c)).OfType(Of System.Windows.Forms.RadioButton)().
                       Where(Function(r) r.Name = "rbtnSim").ToList().ForEach(Sub(r) r.Checked = True))
        Assert.True(texto IsNot Nothing, avisos)
        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Ensino articulado", texto)
    End Sub

    ''' <summary>EB100 warns and prints nothing for a year that is not the 9th, a CEF or a vocational one, or with no student chosen.</summary>
    <Theory>
    <InlineData(8, False, "apenas disponivel para o 9º ano")>
    <InlineData(InovarServices.EnsinoBasico.Ano._9Ano, True, "")>
    Public Sub EB100_sem_ano_do_boletim_ou_sem_aluno_avisa(ano As Integer, semAluno As Boolean, aviso As String)
        AnoDaTurma(ano)
        Dim sessao = SessionHelper.GetFromSession().Report
        If semAluno Then sessao.FK_Aluno = 0
        Dim avisos As String = Nothing
        Assert.Null(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB100)), avisos))
        Assert.False(String.IsNullOrEmpty(avisos))
        Assert.Contains(aviso, avisos)
    End Sub

End Class
