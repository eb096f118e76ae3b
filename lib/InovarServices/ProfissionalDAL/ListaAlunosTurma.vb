Namespace InovarProfissionalDAL.DAL

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The students of a class as a table, by order number: PK_Matricula, FK_Aluno, NumOrdem,
        ''' NumProcesso, Nome, DataNascimento, Situacao, Activa.
        ''' </summary>
        Public Function DaListaAlunosTurma(idTurma As Integer) As DataTable
            Dim dt = NovaTabela("AlunosTurma", "PK_Matricula:Int32", "FK_Aluno:Int32", "NumOrdem:Int32", "NumProcesso:Int32", "Nome", "DataNascimento", "Situacao", "Activa:Boolean")
            For Each r As DataRow In PQ(SqlAlunosTurma & "WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, i.nome", "t", idTurma).Rows
                Dim n = RDN(r, "nascimento")
                dt.Rows.Add(RI(r, "pk_matricula"), RI(r, "fk_aluno"), RI(r, "numeroordemturma"), RI(r, "numeroprocesso"), RS(r, "nome"),
                            If(n.HasValue, n.Value.ToString("dd-MM-yyyy"), ""), RS(r, "situacao"), RB(r, "activa"))
            Next
            Return dt
        End Function

    End Class

End Namespace
