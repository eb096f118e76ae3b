Imports InovarMais.Core.Extensions

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>
    ''' The new students of a school year (enrolled in it, with no enrolment in the year before) and those who attended the
    ''' year before and have no enrolment in it (EB228), exported to Excel.
    ''' </summary>
    Partial Public Class EB228

        Private Const SqlNovos As String =
            "SELECT DISTINCT coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, coalesce(t.designacao, '') AS turma FROM matricula m " &
            "JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE t.anolectivo = @a " &
            "AND NOT EXISTS (SELECT 1 FROM matricula m2 JOIN turma t2 ON t2.pk_turma = m2.fk_turma WHERE m2.fk_aluno = m.fk_aluno AND t2.anolectivo = @a - 1) ORDER BY 2"

        Private Const SqlSaidos As String =
            "SELECT DISTINCT coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, coalesce(t.designacao, '') AS turma FROM matricula m " &
            "JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE t.anolectivo = @a - 1 " &
            "AND NOT EXISTS (SELECT 1 FROM matricula m2 JOIN turma t2 ON t2.pk_turma = m2.fk_turma WHERE m2.fk_aluno = m.fk_aluno AND t2.anolectivo = @a) ORDER BY 2"

        ''' <summary>
        ''' The workbook (xlsx): sheet "Alunos novos" (process, name, class of the year, teaching) and sheet "Sem matrícula"
        ''' (process, name, class of the year before, teaching); temProfissional adds the professional classes' students.
        ''' </summary>
        Public Shared Function Imprime(anoLetivoAtual As Integer, temProfissional As Boolean) As Byte()
            Dim novos = Tabela("Alunos novos"), saidos = Tabela("Sem matrícula")
            Acrescenta(novos, Db.Q(SqlNovos, "a", anoLetivoAtual), "Regular")
            Acrescenta(saidos, Db.Q(SqlSaidos, "a", anoLetivoAtual), "Regular")
            If temProfissional Then
                Acrescenta(novos, InovarProfissionalDAL.DAL.DbProfissional.PQ(SqlNovos, "a", anoLetivoAtual), "Profissional")
                Acrescenta(saidos, InovarProfissionalDAL.DAL.DbProfissional.PQ(SqlSaidos, "a", anoLetivoAtual), "Profissional")
            End If
            Return New Dictionary(Of String, DataTable) From {{novos.TableName, novos}, {saidos.TableName, saidos}}.ExportToNewByteArrayExcel(True)
        End Function

        Private Shared Function Tabela(nome As String) As DataTable
            Dim dt As New DataTable(nome)
            dt.Columns.Add("Processo", GetType(Integer))
            For Each c In {"Nome", "Turma", "Ensino"}
                dt.Columns.Add(c, GetType(String))
            Next
            Return dt
        End Function

        Private Shared Sub Acrescenta(dt As DataTable, alunos As DataTable, ensino As String)
            For Each r As DataRow In alunos.Rows
                dt.Rows.Add(Db.I(r, "processo"), Db.Str(r, "nome"), Db.Str(r, "turma"), ensino)
            Next
        End Sub

    End Class

End Namespace
