Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>A meeting of a class with the parents (table reuniaoencarregadoeducacao).</summary>
    Partial Public Class DTOReuniaoEncarregadoEducacao
        ''' <summary>
        ''' DaDadosReuniaoEncarregadoEducacao fills this key from its argument even when no meeting
        ''' row is found, so a non-zero key alone does not prove the meeting exists; the other
        ''' fields then keep their defaults.
        ''' </summary>
        Public Property PK_ReuniaoEncarregadoEducacao As Integer
        Public Property FK_Turma As Integer
        Public Property Aplicacao As Integer
        ''' <summary>
        ''' The query does not coalesce this column, unlike the others, so a NULL date is left to
        ''' Db.D to convert.
        ''' </summary>
        Public Property Data As Date
        Public Property NumAta As Integer
        ''' <summary>
        ''' TextoAta and Local start as "" and the query coalesces NULL columns to "", so a filled
        ''' object never holds Nothing here.
        ''' </summary>
        Public Property TextoAta As String = ""
        Public Property Local As String = ""
    End Class

    ''' <summary>One item of the agenda of a parents' meeting.</summary>
    Partial Public Class DTOOrdemTrabalhoReuniaoEncEdc
        ''' <summary>
        ''' NULL item numbers are read as 0; items with the same number keep the order of their row
        ''' keys.
        ''' </summary>
        Public Property Numero As Integer
        Public Property Descricao As String = ""
    End Class

    ''' <summary>A pupil of the class with his parent and whether the parent attended a meeting.</summary>
    Partial Public Class DTOAlunoHistoricoReuniaoEncEdc
        ''' <summary>
        ''' Holds the enrolment's pk_matricula, which is also the column the presence rows are
        ''' joined on.
        ''' </summary>
        Public Property FK_Matricula As Integer
        Public Property FK_Aluno As Integer
        Public Property NumeroOrdemTurma As Integer
        Public Property NumeroProcesso As Integer
        Public Property NomeAluno As String = ""
        Public Property NomeEncarregadoEducacao As String = ""
        ''' <summary>
        ''' False both when the parent was marked absent and when no presence row exists for this
        ''' enrolment and meeting, because the LEFT JOIN result is coalesced to false.
        ''' </summary>
        Public Property Presente As Boolean
        Public Property Observacoes As String = ""
    End Class

    Partial Public Class DTOAlunosTurma
        ''' <summary>The name of the pupil's parent (encarregado de educação).</summary>
        Public Property NomeEncEducacao As String = ""
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class MatriculasNovoLayoutService

        ''' <summary>The pupils of a class, in class order, each with his parent.</summary>
        Public Function DaListaAlunosTurmaComEncEducacao(pkTurma As Integer) As List(Of DTOAlunosTurma)
            ' The inner join on identaluno drops enrolments without a pupil row, while the LEFT
            ' JOIN keeps pupils with no parent (name "", PK_EncEdc 0). Enrolments of every
            ' situation are returned, with FK_SituacaoMatricula left for the caller to filter.
            ' Sorting uses the raw numeroordemturma, so in PostgreSQL ascending order pupils
            ' without a number come after the numbered ones even though they are read as 0.
            Return Db.Q("SELECT m.pk_matricula, m.fk_aluno, coalesce(m.numeroordemturma, 0) AS numeroordemturma, coalesce(m.fk_situacaodamatricula, 0) AS fk_situacaodamatricula, " &
                        "coalesce(m.fk_encarregadoeducacao, 0) AS fk_encarregadoeducacao, coalesce(a.nome, '') AS nome, coalesce(a.numeroprocesso, 0) AS numeroprocesso, coalesce(ee.nome, '') AS encarregado " &
                        "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno LEFT JOIN encarregadoeducacao ee ON ee.pk_encarregadoeducacao = m.fk_encarregadoeducacao " &
                        "WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, a.nome", "t", pkTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunosTurma With {
                    .FK_Aluno = Db.I(r, "fk_aluno"),
                    .FK_Matricula = Db.I(r, "pk_matricula"),
                    .NumeroProcesso = Db.I(r, "numeroprocesso"),
                    .NomeAluno = Db.Str(r, "nome"),
                    .NumeroOrdemTurma = Db.I(r, "numeroordemturma"),
                    .FK_SituacaoMatricula = Db.I(r, "fk_situacaodamatricula"),
                    .PK_EncEdc = Db.I(r, "fk_encarregadoeducacao"),
                    .NomeEncEducacao = Db.Str(r, "encarregado")}).ToList()
        End Function

    End Class

    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>A parents' meeting; an empty one when there is none.</summary>
        Public Function DaDadosReuniaoEncarregadoEducacao(pkReuniao As Integer) As DTOReuniaoEncarregadoEducacao
            ' Seeded with the requested key so the empty result still identifies what was asked
            ' for.
            Dim dto As New DTOReuniaoEncarregadoEducacao With {.PK_ReuniaoEncarregadoEducacao = pkReuniao}
            Dim dt = Db.Q("SELECT coalesce(fk_turma, 0) AS fk_turma, coalesce(aplicacao, 0) AS aplicacao, data, coalesce(numeroata, 0) AS numeroata, coalesce(textoata, '') AS textoata, coalesce(local, '') AS local " &
                          "FROM reuniaoencarregadoeducacao WHERE pk_reuniaoencarregadoeducacao = @r", "r", pkReuniao)
            ' No meeting with that key: the seed is returned with FK_Turma, Aplicacao and NumAta
            ' at 0 and the texts at "".
            If dt.Rows.Count = 0 Then Return dto
            Dim r = dt.Rows(0)
            dto.FK_Turma = Db.I(r, "fk_turma")
            dto.Aplicacao = Db.I(r, "aplicacao")
            dto.Data = Db.D(r, "data")
            dto.NumAta = Db.I(r, "numeroata")
            dto.TextoAta = Db.Str(r, "textoata")
            dto.Local = Db.Str(r, "local")
            Return dto
        End Function

        ''' <summary>The agenda of a parents' meeting, by item number.</summary>
        Public Function DaListaOrdemTrabalhoReuniaoEncEdc(pkReuniao As Integer) As List(Of DTOOrdemTrabalhoReuniaoEncEdc)
            ' Sorting by item number and then by row key keeps duplicate numbers in a stable order
            ' between calls.
            Return Db.Q("SELECT coalesce(numero, 0) AS numero, coalesce(descricao, '') AS descricao FROM reuniaoencarregadoeducacaoordemtrabalho WHERE fk_reuniaoencarregadoeducacao = @r " &
                        "ORDER BY numero, pk_reuniaoencarregadoeducacaoordemtrabalho", "r", pkReuniao) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOOrdemTrabalhoReuniaoEncEdc With {.Numero = Db.I(r, "numero"), .Descricao = Db.Str(r, "descricao")}).ToList()
        End Function

        ''' <summary>
        ''' The pupils of a class (of the professional courses when the application is Profissional),
        ''' each with his parent and whether that parent attended the meeting given.
        ''' </summary>
        Public Function DaListaAlunosTurmaComHistoricoReunioesEncEdc(pkReuniao As Integer, pkTurma As Integer, aplicacao As AppItem) As List(Of DTOAlunoHistoricoReuniaoEncEdc)
            ' For Profissional the enrolments come from the profissional schema, where the
            ' parent's name is a text column on the enrolment; otherwise it is looked up by
            ' fk_encarregadoeducacao. Both fragments are fixed literals, so only @r and @t carry
            ' values into the query.
            Dim e = If(aplicacao = AppItem.Profissional, "profissional.", "")
            Dim ee = If(aplicacao = AppItem.Profissional, "coalesce(m.encarregadoeducacao, '')", "coalesce((SELECT x.nome FROM encarregadoeducacao x WHERE x.pk_encarregadoeducacao = m.fk_encarregadoeducacao), '')")
            ' The meeting filter sits in the ON clause of the presence join, not in WHERE, so
            ' every pupil of the class appears once even without a presence row. For example, a
            ' class of 20 with 15 recorded presences gives 20 rows, 5 of them with Presente False
            ' and Observacoes "".
            Return Db.Q("SELECT m.pk_matricula, coalesce(m.fk_aluno, 0) AS fk_aluno, coalesce(m.numeroordemturma, 0) AS numeroordemturma, coalesce(a.numeroprocesso, 0) AS numeroprocesso, " &
                        "coalesce(a.nome, '') AS nome, " & ee & " AS encarregado, coalesce(p.presente, false) AS presente, coalesce(p.observacoes, '') AS observacoes " &
                        "FROM " & e & "matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                        "LEFT JOIN reuniaoencarregadoeducacaopresenca p ON p.fk_reuniaoencarregadoeducacao = @r AND p.fk_matricula = m.pk_matricula " &
                        "WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, a.nome", "r", pkReuniao, "t", pkTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunoHistoricoReuniaoEncEdc With {
                    .FK_Matricula = Db.I(r, "pk_matricula"),
                    .FK_Aluno = Db.I(r, "fk_aluno"),
                    .NumeroOrdemTurma = Db.I(r, "numeroordemturma"),
                    .NumeroProcesso = Db.I(r, "numeroprocesso"),
                    .NomeAluno = Db.Str(r, "nome"),
                    .NomeEncarregadoEducacao = Db.Str(r, "encarregado"),
                    .Presente = Db.B(r, "presente"),
                    .Observacoes = Db.Str(r, "observacoes")}).ToList()
        End Function

    End Class

End Namespace
