Imports System.Windows.Forms
Imports InovarServices.EnsinoBasico

''' <summary>
''' One student in a class of the active year, regular and professional, chosen in the session as the start's
''' main window does (class, student, enrolment); the rows go when the test ends. Tests add the rows their report reads.
''' </summary>
Public Class AlunoNaTurma
    Implements IDisposable

    Public Const Id As Integer = 9401, Ano As Integer = 2026
    Public Const Nome As String = "Quitéria Turma Teste"

    Public Sub New()
        Prepara()
        Limpa()
        Executa("INSERT INTO turma (pk_turma, anolectivo, fk_nivelensino, designacao) VALUES (@p0, @p1, @p2, 'TT')", Id, Ano, CInt(NivelEnsino.PrimeiroCiclo))
        Executa("INSERT INTO identaluno (pk_identaluno, nome, numeroprocesso) VALUES (@p0, @p1, 94017)", Id, Nome)
        Executa("INSERT INTO matricula (pk_matricula, fk_aluno, fk_turma, numeroordemturma) VALUES (@p0, @p0, @p0, 1)", Id)
        Executa("INSERT INTO profissional.turma (pk_turma, anolectivo, designacao) VALUES (@p0, @p1, 'TP')", Id, Ano)
        Executa("INSERT INTO profissional.matricula (pk_matricula, fk_aluno, fk_turma, numeroordemturma) VALUES (@p0, @p0, @p0, 1)", Id)
        Dim sessao = SessionHelper.GetFromSession()
        sessao.AnoLectivo.Inteiro = Ano
        sessao.AnoLectivoProfissional.AnoLectivoInteiro = Ano
        sessao.Report.Turmas = New Dictionary(Of Integer, String) From {{Id, "TT"}}
        sessao.Report.FK_Turma = Id
        sessao.Report.Nome_Turma = "TT"
        sessao.Report.FK_Aluno = Id
        sessao.Report.FK_Matricula = Id
        sessao.Report.Matriculas = New Dictionary(Of Integer, Integer) From {{Id, Id}}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Limpa()
    End Sub

    ''' <summary>Rows a test added under the same key go first: each table named is cleared of the key in its column.</summary>
    Public Shared Sub Limpa(ParamArray tabelasColunas As String())
        For Each t In tabelasColunas.Concat({"profissional.matricula pk_matricula", "profissional.turma pk_turma", "matricula pk_matricula", "identaluno pk_identaluno", "turma pk_turma"})
            Dim partes = t.Split(" "c)
            Executa($"DELETE FROM {partes(0)} WHERE {partes(1)} = @p0", Id)
        Next
    End Sub

    ''' <summary>Clicks the form's button whose text starts with the given one (a dialog's OK, Print, ...).</summary>
    Public Shared Sub Clica(janela As Form, texto As String)
        Descendentes(janela).OfType(Of Button)().First(Function(b) b.Text.StartsWith(texto, StringComparison.OrdinalIgnoreCase)).PerformClick()
    End Sub

End Class
