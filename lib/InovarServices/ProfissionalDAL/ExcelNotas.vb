Namespace InovarProfissionalDAL.DAL

    ''' <summary>The module grades given in a period, for the export of grades to Excel (PExcelNotas).</summary>
    Public Class PExcelNota

        ''' <summary>
        ''' The module grades dated between dataInicio and dataFim (both days included), by class, student and module:
        ''' Turma, Processo, Aluno, Disciplina, Modulo, Nota, DataNota.
        ''' </summary>
        Public Function getNotasParaExcel(dataInicio As Date, dataFim As Date) As DataTable
            Dim dt = NovaTabela("NotasProfissional", "Turma", "Processo:Int32", "Aluno", "Disciplina", "Modulo", "Nota", "DataNota")
            For Each r As DataRow In PQ("SELECT coalesce(t.designacao, '') AS turma, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS aluno, x.nomeextenso, " &
                                       "trim(coalesce(mo.codigo, '') || ' ' || coalesce(mo.designacao, '')) AS modulo, coalesce(lmm.nota, '') AS nota, lmm.datanota " &
                                       SqlNotas & "LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                                       "WHERE lmm.datanota >= @de AND lmm.datanota < @ate::date + 1 ORDER BY t.designacao, i.nome, x.ordem, x.nomeextenso, mo.codigo",
                                       "de", dataInicio.Date, "ate", dataFim.Date).Rows
                dt.Rows.Add(RS(r, "turma"), RI(r, "processo"), RS(r, "aluno"), RS(r, "nomeextenso"), RS(r, "modulo"), RS(r, "nota"),
                            If(IsDBNull(r("datanota")), "", CDate(r("datanota")).ToString("dd-MM-yyyy")))
            Next
            Return dt
        End Function

    End Class

End Namespace
