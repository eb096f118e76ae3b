Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The letter to the guardian about a pupil's absences (EB182).</summary>
    Partial Public Class EB182

        ''' <summary>
        ''' The absences (faltaaluno) of a pupil of a class between two dates: Disciplina, Modulo
        ''' (the vocational module of the class's year the date falls in, else ""), Data, Faltas
        ''' (the kind: "I" unjustified, "J" justified, repeated per lesson time), with the course's
        ''' name (NomeCurso) and the school years it spans (AnoInicio, AnoFim) in every row.
        ''' </summary>
        Public Function Listar(pkTurma As Integer, pkAluno As Integer, dataInicio As Date, dataTermo As Date) As DataTable
            Dim curso = DALDTOs.DTOCursoTurma.DaCursoDaTurma(pkTurma)
            Dim dt = Db.Q("SELECT coalesce(d.nomeextenso, '') AS ""Disciplina"", '' AS ""Modulo"", f.data::timestamp AS ""Data"", " &
                          "repeat(CASE WHEN coalesce(f.justificada, false) THEN 'J' ELSE 'I' END, greatest(coalesce(f.tempos, 1), 1)) AS ""Faltas"", " &
                          "@ai AS ""AnoInicio"", @af AS ""AnoFim"", @nc AS ""NomeCurso"" " &
                          "FROM faltaaluno f JOIN matricula m ON m.pk_matricula = f.fk_matricula LEFT JOIN disciplina d ON d.pk_disciplina = f.fk_disciplina " &
                          "WHERE m.fk_turma = @t AND m.fk_aluno = @a AND f.data BETWEEN @i AND @f ORDER BY d.nomeextenso, f.data",
                          "t", pkTurma, "a", pkAluno, "i", dataInicio.Date, "f", dataTermo.Date, "ai", curso.AnoLectivoInicio, "af", curso.AnoLectivoTermo, "nc", curso.Nome)
            _contagem = dt.Rows.Cast(Of DataRow)().SelectMany(Function(r) Db.Str(r, "Faltas").ToCharArray()).GroupBy(Function(c) c) _
                .ToDictionary(Function(g) If(g.Key = "J"c, "Justificadas", "Injustificadas"), Function(g) g.Count())
            Return dt
        End Function

        Private _contagem As New Dictionary(Of String, Integer)

        ''' <summary>The lesson times missed in the absences last listed, by kind: "Injustificadas: 3; Justificadas: 2".</summary>
        Public Function ListarContagemDeFaltasTotal() As String
            Return String.Join("; ", _contagem.OrderBy(Function(k) k.Key).Select(Function(k) k.Key & ": " & k.Value))
        End Function

    End Class

End Namespace
