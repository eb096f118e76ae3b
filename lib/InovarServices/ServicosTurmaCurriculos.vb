Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    Partial Public Class TurmaService

        ''' <summary>A subject offered to a class and whether the meeting minutes print it.</summary>
        Partial Public Class DisciplinasTurmas
            Public Property IDOferta As Integer
            Public Property IDDisciplina As Integer
            Public Property Nome As String = ""
            Public Property MostraNaImpressao As Boolean
        End Class

        ''' <summary>The students enrolled in a class, in class order, whatever their situation.</summary>
        Public Function DaListaAlunosTurma(pkTurma As Integer) As List(Of DTOAlunosTurma)
            Return Db.Q("SELECT m.pk_matricula, m.fk_aluno, coalesce(m.numeroordemturma, 0) AS numeroordemturma, coalesce(m.fk_situacaodamatricula, 0) AS fk_situacaodamatricula, " &
                        "coalesce(m.fk_encarregadoeducacao, 0) AS fk_encarregadoeducacao, coalesce(a.nome, '') AS nome, coalesce(a.numeroprocesso, 0) AS numeroprocesso " &
                        "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, a.nome", "t", pkTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunosTurma With {
                    .FK_Aluno = Db.I(r, "fk_aluno"),
                    .FK_Matricula = Db.I(r, "pk_matricula"),
                    .NumeroProcesso = Db.I(r, "numeroprocesso"),
                    .NomeAluno = Db.Str(r, "nome"),
                    .NumeroOrdemTurma = Db.I(r, "numeroordemturma"),
                    .FK_SituacaoMatricula = Db.I(r, "fk_situacaodamatricula"),
                    .PK_EncEdc = Db.I(r, "fk_encarregadoeducacao")}).ToList()
        End Function

        ''' <summary>
        ''' The subjects offered to a class, in the order of its curricular matrix, with their kind
        ''' and weekly load; comEnsinoArticulado keeps the subjects of articulated teaching too.
        ''' </summary>
        Public Function DaListaDisciplinasTurma(pkTurma As Integer, Optional comEnsinoArticulado As Boolean = True) As List(Of DTODisciplinasTurma)
            Return Db.Q("SELECT d.pk_disciplina, oc.pk_ofertacurricular, coalesce(d.nomeextenso, '') AS nomeextenso, coalesce(d.nomereduzido, '') AS nomereduzido, " &
                        "coalesce(d.fk_tipodisciplina, 0) AS fk_tipodisciplina, coalesce(mc.fk_grupoopcaodisciplinar, 0) AS fk_grupoopcaodisciplinar, coalesce(mc.ordem, 0) AS ordem, " &
                        "coalesce(mc.ensinoarticulado, false) AS ensinoarticulado, coalesce(mc.cargahorariasemanal, 0) AS cargahorariasemanal, " &
                        "coalesce((SELECT string_agg(ot.designacao, ', ' ORDER BY ot.designacao) FROM ofertaturno ot WHERE ot.fk_ofertacurricular = oc.pk_ofertacurricular), '') AS turno " &
                        "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                        "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE oc.fk_turma = @t AND (@ea OR NOT coalesce(mc.ensinoarticulado, false)) " &
                        "ORDER BY mc.ordem, d.nomeextenso", "t", pkTurma, "ea", comEnsinoArticulado) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTODisciplinasTurma With {
                    .FK_Disciplina = Db.I(r, "pk_disciplina"),
                    .PK_Disciplina = Db.I(r, "pk_disciplina"),
                    .FK_OfertaCurricular = Db.I(r, "pk_ofertacurricular"),
                    .Nome = Db.Str(r, "nomeextenso"),
                    .Disciplina = Db.Str(r, "nomeextenso"),
                    .Abreviatura = If(Db.Str(r, "nomereduzido") <> "", Db.Str(r, "nomereduzido"), Db.Str(r, "nomeextenso")),
                    .IDTipo = Db.I(r, "fk_tipodisciplina"),
                    .Fk_GrupoOpcaoDisciplinar = Db.I(r, "fk_grupoopcaodisciplinar"),
                    .EnsinoArticulado = Db.B(r, "ensinoarticulado"),
                    .Ordem = Db.I(r, "ordem"),
                    .CargaHorariaSemanal = CDec(r("cargahorariasemanal")),
                    .Turno = Db.Str(r, "turno")}).ToList()
        End Function

        ''' <summary>The class with its short year name in front ("5.º A").</summary>
        Public Function DaNomeTurmaComAnoSimples(pkTurma As Integer) As String
            Return DaNomeTurmaComAno(pkTurma, True)
        End Function

        ''' <summary>
        ''' The name of a 1st-cycle class, which may hold pupils of several years: the short names of
        ''' the years of its pupils (or of the class), joined by "/", then the class letter.
        ''' </summary>
        Public Function DaNomeTurmaComAnoPrimeiroCiclo(pkTurma As Integer) As String
            Dim anos = Db.Q("SELECT DISTINCT a.pk_nomeanoescolar, coalesce(nullif(a.nomeabreviadoparaturma, ''), a.designacao, '') AS ano " &
                            "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) " &
                            "WHERE m.fk_turma = @t ORDER BY a.pk_nomeanoescolar", "t", pkTurma).Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "ano").Trim()).Where(Function(s) s <> "").ToList()
            If anos.Count <= 1 Then Return DaNomeTurmaComAno(pkTurma, True)
            Return String.Join("/", anos) & " " & DaDesignacaoTurma(pkTurma)
        End Function

        ''' <summary>The class with its short year name in front, joined by separador ("5.º" + " " + "A").</summary>
        Public Function DaNomeTurmaComAno(pkTurma As Integer, separador As String) As String
            Return DaNomeTurmaComAno(pkTurma, separador, "")
        End Function

        ''' <summary>The class with its short year name in front, joined by separador and followed by sufixo ("5.º" + " " + "A").</summary>
        Public Function DaNomeTurmaComAno(pkTurma As Integer, separador As String, sufixo As String) As String
            Dim dt = Db.Q("SELECT coalesce(t.designacao, '') AS designacao, coalesce(nullif(a.nomeabreviadoparaturma, ''), a.designacao, '') AS ano FROM turma t " &
                          "LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano WHERE t.pk_turma = @t", "t", pkTurma)
            If dt.Rows.Count = 0 Then Return ""
            Dim r = dt.Rows(0)
            Dim ano = Db.Str(r, "ano").Trim()
            Return If(ano = "", "", ano & separador) & Db.Str(r, "designacao").Trim() & sufixo
        End Function

        ''' <summary>The school year (grade) of a class.</summary>
        Public Function DaIDAnoPeloIDTurma(pkTurma As Integer) As Integer
            Return Db.Int("SELECT fk_ano FROM turma WHERE pk_turma = @t", "t", pkTurma)
        End Function

        ''' <summary>The classes of a school in a school year.</summary>
        Public Function ListaTurmasDaEscola(idEscola As Integer, anoLectivo As Integer) As List(Of DTOTurmas)
            Return DaListaTurmas(idEscola, anoLectivo)
        End Function

        ''' <summary>The subjects offered to a class, each flagged whether it is printed (ofertacurricular.mostranaimpressao).</summary>
        Public Shared Function DaDisciplinasDaTurmasMostraOuNao(pkTurma As Integer) As List(Of DisciplinasTurmas)
            Return Db.Q("SELECT oc.pk_ofertacurricular, d.pk_disciplina, coalesce(d.nomeextenso, '') AS nomeextenso, coalesce(oc.mostranaimpressao, true) AS mostranaimpressao " &
                        "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                        "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE oc.fk_turma = @t ORDER BY mc.ordem, d.nomeextenso", "t", pkTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DisciplinasTurmas With {
                    .IDOferta = Db.I(r, "pk_ofertacurricular"),
                    .IDDisciplina = Db.I(r, "pk_disciplina"),
                    .Nome = Db.Str(r, "nomeextenso"),
                    .MostraNaImpressao = Db.B(r, "mostranaimpressao")}).ToList()
        End Function

    End Class

    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>The subjects offered to a class, each flagged whether it is printed.</summary>
        Public Shared Function DaDisciplinasDaTurmasMostraOuNao(pkTurma As Integer) As List(Of TurmaService.DisciplinasTurmas)
            Return TurmaService.DaDisciplinasDaTurmasMostraOuNao(pkTurma)
        End Function

    End Class

    Partial Public Class ProfessorServiceNovoLayout

        ''' <summary>The full name of a teacher; "" when there is none.</summary>
        Public Function DaNomeProfessor(pkProfessor As Integer) As String
            Dim o = Db.S("SELECT nome FROM professor WHERE pk_professor = @p", "p", pkProfessor)
            Return If(o Is Nothing, "", CStr(o))
        End Function

        ''' <summary>The short name of a teacher, else his full name.</summary>
        Public Function DaNomeReduzidoProfessor(pkProfessor As Integer) As String
            Dim o = Db.S("SELECT coalesce(nullif(nomereduzido, ''), nome) FROM professor WHERE pk_professor = @p", "p", pkProfessor)
            Return If(o Is Nothing, "", CStr(o))
        End Function

        ''' <summary>True when the teacher is the class director of the class.</summary>
        Public Function VerificaProfDTTurma(pkProfessor As Integer, pkTurma As Integer) As Boolean
            Return pkProfessor <> 0 AndAlso Db.Int("SELECT count(*) FROM turma WHERE pk_turma = @t AND fk_professordirectorturma = @p", "t", pkTurma, "p", pkProfessor) > 0
        End Function

    End Class

    Partial Public Class ImagensService

        ''' <summary>The European Social Fund logo a school prints on its reports; Nothing when it has none.</summary>
        Public Function DaLogotipoFundoSocialRelatoriosByte(idEscola As Integer) As Byte()
            Dim dt = Db.Q("SELECT logotipo_fundosocialeuropeu FROM logotiposrelatorios WHERE fk_escola = @e", "e", idEscola)
            If dt.Rows.Count = 0 Then Return Nothing
            Return Db.Bytes(dt.Rows(0), "logotipo_fundosocialeuropeu")
        End Function

    End Class

    Partial Public Class CurriculosServiceNovoLayout

        ''' <summary>A subject (table disciplina).</summary>
        Public Function DaDisciplina(pkDisciplina As Integer) As DTODisciplina
            Dim dto As New DTODisciplina
            Dim dt = Db.Q("SELECT pk_disciplina, coalesce(nomeextenso, '') AS nomeextenso, coalesce(nomereduzido, '') AS nomereduzido, coalesce(fk_tipodisciplina, 0) AS fk_tipodisciplina " &
                          "FROM disciplina WHERE pk_disciplina = @d", "d", pkDisciplina)
            If dt.Rows.Count = 0 Then Return dto
            Dim r = dt.Rows(0)
            dto.PK_Disciplina = Db.I(r, "pk_disciplina")
            dto.Nome = Db.Str(r, "nomeextenso")
            dto.NomeExtenso = Db.Str(r, "nomeextenso")
            dto.Abreviatura = If(Db.Str(r, "nomereduzido") <> "", Db.Str(r, "nomereduzido"), Db.Str(r, "nomeextenso"))
            dto.FK_TipoDisciplina = Db.I(r, "fk_tipodisciplina")
            Return dto
        End Function

        ''' <summary>The official course of a curriculum, with its level and the level's abbreviation.</summary>
        Public Function DaCursoOficialDoCurso(pkCurso As Integer) As DTOCurso
            Dim dto As New DTOCurso
            Dim dt = Db.Q("SELECT c.pk_curso, coalesce(c.nome, '') AS nome, coalesce(c.codigo_interno, 0) AS codigo_interno, coalesce(c.decretolei, '') AS decretolei, " &
                          "coalesce(c.fk_nivelensino, 0) AS fk_nivelensino, coalesce(n.abreviatura, n.designacao, '') AS abreviaturanivel " &
                          "FROM curso c LEFT JOIN nivelensino n ON n.pk_nivelensino = c.fk_nivelensino WHERE c.pk_curso = @c", "c", pkCurso)
            If dt.Rows.Count = 0 Then Return dto
            Dim r = dt.Rows(0)
            dto.PK_Curso = Db.I(r, "pk_curso")
            dto.Nome = Db.Str(r, "nome")
            dto.CodigoInterno = Db.I(r, "codigo_interno")
            dto.DecretoLei = Db.Str(r, "decretolei")
            dto.FK_NivelEnsino = Db.I(r, "fk_nivelensino")
            dto.AbreviaturaNivelEnsino = Db.Str(r, "abreviaturanivel")
            Return dto
        End Function

    End Class

    Partial Public Class DTOCurso
        Public Property FK_NivelEnsino As Integer
        Public Property AbreviaturaNivelEnsino As String = ""
    End Class

End Namespace

Namespace InovarServices.DALDTOs

    Partial Public Class DTODisciplinasTurma
        Public Property PK_Disciplina As Integer
        Public Property Disciplina As String = ""
        Public Property IDTipo As Integer
        Public Property Turno As String = ""
        Public Property CargaHorariaSemanal As Decimal
    End Class

    Partial Public Class DTODisciplina
        Public Property NomeExtenso As String = ""
        Public Property FK_TipoDisciplina As Integer
    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class SalasService

        ''' <summary>The rooms (all, or those given) by key, with their short name.</summary>
        Public Shared Function HashSalasSimples(Optional pksSala As IEnumerable(Of Integer) = Nothing) As Dictionary(Of Integer, String)
            Dim dt = If(pksSala Is Nothing,
                        Db.Q("SELECT pk_sala, coalesce(abreviatura, '') AS abreviatura FROM sala"),
                        Db.Q("SELECT pk_sala, coalesce(abreviatura, '') AS abreviatura FROM sala WHERE pk_sala = ANY(@s)", "s", Db.Arr(pksSala)))
            Return dt.Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_sala"), Function(r) Db.Str(r, "abreviatura"))
        End Function

        ''' <summary>All the rooms by key, with their short name, by name; with linhaVazia first an empty entry (key 0) for "no room".</summary>
        Public Shared Function HashSalasSimples(linhaVazia As Boolean) As Dictionary(Of Integer, String)
            Dim r As New Dictionary(Of Integer, String)
            If linhaVazia Then r.Add(0, "")
            For Each kv In HashSalasSimples().OrderBy(Function(x) x.Value)
                r(kv.Key) = kv.Value
            Next
            Return r
        End Function

    End Class

End Namespace
