Namespace InovarServices.EnsinoBasico

    ''' <summary>A block of a parents' meeting: the date and times in which the parents meet a subject's teacher.</summary>
    Partial Public Class DTOBlocoReuniaoEncarregadoEducacao
        Public Property PK_ReuniaoEncarregadoEducacaoBloco As Integer
        Public Property PK_ReuniaoEncarregadoEducacao As Integer
        ''' <summary>The day, "dd-MM-yyyy".</summary>
        Public Property Data As String = ""
        Public Property HoraInicio As String = ""
        Public Property HoraTermo As String = ""
    End Class

    ''' <summary>The blocks of the parents' meetings (reuniaoencarregadoeducacaobloco).</summary>
    Partial Public Class BlocosReunioesEncarregadosDeEducacaoService

        ''' <summary>The blocks of the meeting given, by day and start time.</summary>
        Public Function GetBlocosReunioesEncaregadosDeEducacao(pkReuniao As Integer) As List(Of DTOBlocoReuniaoEncarregadoEducacao)
            Return Db.Q("SELECT b.pk_reuniaoencarregadoeducacaobloco, b.fk_reuniaoencarregadoeducacao, coalesce(b.data, r.data) AS data, coalesce(b.horainicio, '') AS horainicio, coalesce(b.horatermo, '') AS horatermo " &
                        "FROM reuniaoencarregadoeducacaobloco b JOIN reuniaoencarregadoeducacao r ON r.pk_reuniaoencarregadoeducacao = b.fk_reuniaoencarregadoeducacao " &
                        "WHERE b.fk_reuniaoencarregadoeducacao = @r ORDER BY 3, 4", "r", pkReuniao) _
                .Rows.Cast(Of DataRow)().Select(Function(x) New DTOBlocoReuniaoEncarregadoEducacao With {
                    .PK_ReuniaoEncarregadoEducacaoBloco = Db.I(x, "pk_reuniaoencarregadoeducacaobloco"),
                    .PK_ReuniaoEncarregadoEducacao = Db.I(x, "fk_reuniaoencarregadoeducacao"),
                    .Data = If(IsDBNull(x("data")), "", CDate(x("data")).ToString("dd-MM-yyyy")),
                    .HoraInicio = Db.Str(x, "horainicio"),
                    .HoraTermo = Db.Str(x, "horatermo")}).ToList()
        End Function

        ''' <summary>
        ''' The blocks of the meeting given, of the classes of the school year given, one row each:
        ''' Disciplina_Turma ("subject - class"), Disciplina, Turma, Professor, Sala, Data, HoraInicio,
        ''' HoraTermo; by subject and class, then time.
        ''' </summary>
        Public Function GetBlocosReunioesEncaregadosDeEducacao2(pkReuniao As Integer, anoLectivo As Integer) As DataTable
            Return Db.Q("SELECT coalesce(d.nomeextenso, '') || ' - ' || trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Disciplina_Turma"", " &
                        "coalesce(d.nomeextenso, '') AS ""Disciplina"", trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", " &
                        "coalesce(p.nome, '') AS ""Professor"", coalesce(s.abreviatura, '') AS ""Sala"", coalesce(to_char(coalesce(b.data, r.data), 'DD-MM-YYYY'), '') AS ""Data"", " &
                        "coalesce(b.horainicio, '') AS ""HoraInicio"", coalesce(b.horatermo, '') AS ""HoraTermo"" " &
                        "FROM reuniaoencarregadoeducacaobloco b JOIN reuniaoencarregadoeducacao r ON r.pk_reuniaoencarregadoeducacao = b.fk_reuniaoencarregadoeducacao " &
                        "LEFT JOIN turma t ON t.pk_turma = coalesce(b.fk_turma, r.fk_turma) LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano " &
                        "LEFT JOIN disciplina d ON d.pk_disciplina = b.fk_disciplina LEFT JOIN professor p ON p.pk_professor = b.fk_professor LEFT JOIN sala s ON s.pk_sala = b.fk_sala " &
                        "WHERE b.fk_reuniaoencarregadoeducacao = @r AND (t.anolectivo = @a OR t.anolectivo IS NULL) ORDER BY 1, coalesce(b.data, r.data), b.horainicio",
                        "r", pkReuniao, "a", anoLectivo)
        End Function

    End Class

End Namespace
