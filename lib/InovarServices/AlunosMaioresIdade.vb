Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>An active student who is of age or comes of age (18) by the end of the school year.</summary>
    Partial Public Class DTOAlunosAtivosCC
        Public Property Processo As Integer
        Public Property Nome As String = ""
        Public Property Turma As String = ""
        Public Property DataNascimento As String = ""
        Public Property Idade As Integer
        Public Property DataMaioridade As String = ""
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class AlunosAtivosService

        Private Const SqlMaioresIdade As String =
            "SELECT DISTINCT coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, coalesce(t.designacao, '') AS turma, i.nascimento FROM matricula m " &
            "JOIN turma t ON t.pk_turma = m.fk_turma JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
            "WHERE t.anolectivo = @a AND coalesce(m.fk_situacaodamatricula, 1) = 1 AND i.nascimento IS NOT NULL AND i.nascimento::date <= @limite "

        ''' <summary>
        ''' The active students of the school year who are 18 or turn 18 by the end of the school year (31 August), by class and
        ''' name, with their age today; the professional courses' students (their database) when the school has them, and the
        ''' adult-education (recorrente) classes only when temRecorrente.
        ''' </summary>
        Public Shared Function DaAlunosMaioresIdade(temProfissional As Boolean, temRecorrente As Boolean, anoLectivo As Integer) As List(Of DTOAlunosAtivosCC)
            Dim limite = New Date(anoLectivo + 1, 8, 31).AddYears(-18)
            Dim linhas = Db.Q(SqlMaioresIdade & "AND (@rec OR NOT coalesce(t.recorrente, false)) ORDER BY turma, nome", "a", anoLectivo, "limite", limite, "rec", temRecorrente).Rows.Cast(Of DataRow)().ToList()
            If temProfissional Then
                linhas.AddRange(InovarProfissionalDAL.DAL.DbProfissional.PQ(SqlMaioresIdade & "ORDER BY turma, nome", "a", anoLectivo, "limite", limite).Rows.Cast(Of DataRow)())
            End If
            Return linhas.Select(Function(r)
                                     Dim nasc = Db.D(r, "nascimento").Date
                                     Dim idade = Date.Today.Year - nasc.Year - If(Date.Today < nasc.AddYears(Date.Today.Year - nasc.Year), 1, 0)
                                     Return New DTOAlunosAtivosCC With {.Processo = Db.I(r, "processo"), .Nome = Db.Str(r, "nome"), .Turma = Db.Str(r, "turma"),
                                                                        .DataNascimento = nasc.ToString("dd-MM-yyyy"), .Idade = idade, .DataMaioridade = nasc.AddYears(18).ToString("dd-MM-yyyy")}
                                 End Function).ToList()
        End Function

    End Class

    Partial Public Class AlunoService

        ''' <summary>The students (identaluno keys) of the process numbers given who have an enrolment in a class of the school, by process number.</summary>
        Public Function DaIdsAlunoPelosProcessos(processos As IEnumerable(Of Integer), idEscola As Integer) As IDictionary(Of Integer, Integer)
            Return Db.Q("SELECT i.numeroprocesso, min(i.pk_identaluno) AS pk_identaluno FROM identaluno i WHERE i.numeroprocesso = ANY(@p) " &
                        "AND EXISTS (SELECT 1 FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = i.pk_identaluno AND t.fk_escola = @e) GROUP BY i.numeroprocesso",
                        "p", Db.Arr(processos), "e", idEscola).Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "numeroprocesso"), Function(r) Db.I(r, "pk_identaluno"))
        End Function

    End Class

End Namespace
