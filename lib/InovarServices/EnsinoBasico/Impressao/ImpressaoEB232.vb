Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The annual record of a pupil's evaluations (EB232): per subject the grades, syntheses and absences of each term.</summary>
    Partial Public Class EB232

        Partial Public Class Dados
            ''' <summary>
            ''' The class whose enrolments, curricular offer and semester setting Listar reads.
            ''' </summary>
            Public Property IDTurma As Integer
            ''' <summary>The enrolments to print; all of the class when empty.</summary>
            Public Property IDsMatriculas As New List(Of Integer)
            ''' <summary>
            ''' When set, fills the Sintese1P to Sintese4P fields of each subject line.
            ''' </summary>
            Public Property IncluirSintesesDisciplinas As Boolean
            ''' <summary>
            ''' When set, fills the SinteseGlobal fields of each pupil's record.
            ''' </summary>
            Public Property IncluirSintesesGlobais As Boolean
            ''' <summary>
            ''' When false, the domain and parameter queries are skipped and only subject lines are
            ''' produced.
            ''' </summary>
            Public Property IncluirDominiosEParametros As Boolean
            Public Property ComMorada As Boolean
        End Class

        ''' <summary>One line of the record: a subject (with its grades, syntheses and absences), or one of its domains or parameters.</summary>
        Partial Public Class Linha
            ''' <summary>
            ''' Also copied onto domain and parameter lines so that they stay with their subject.
            ''' </summary>
            Public Property Disciplina As String = ""
            ''' <summary>
            ''' Justified absences, summed by tempos; an absence with no tempos counts as 1.
            ''' </summary>
            Public Property FaltasJ As Integer
            Public Property FaltasI As Integer
            ''' <summary>
            ''' Fields 1P to 4P hold terms 1 to 4. Terms that the class does not use stay "".
            ''' </summary>
            Public Property Nota1P As String = ""
            Public Property Nota2P As String = ""
            Public Property Nota3P As String = ""
            Public Property Nota4P As String = ""
            Public Property Sintese1P As String = ""
            Public Property Sintese2P As String = ""
            Public Property Sintese3P As String = ""
            Public Property Sintese4P As String = ""
            ''' <summary>
            ''' Set only on domain lines.
            ''' </summary>
            Public Property Dominio As String = ""
            Public Property ClassDominio1P As String = ""
            Public Property ClassDominio2P As String = ""
            Public Property ClassDominio3P As String = ""
            Public Property ClassDominio4P As String = ""
            ''' <summary>
            ''' Set only on parameter lines.
            ''' </summary>
            Public Property Parametro As String = ""
            Public Property Classificacao1P As String = ""
            Public Property Classificacao2P As String = ""
            Public Property Classificacao3P As String = ""
            Public Property Classificacao4P As String = ""
        End Class

        ''' <summary>The record of one pupil.</summary>
        Partial Public Class Formula
            Public Property PK_Matricula As Integer
            ''' <summary>
            ''' 0 when the enrolment has no guardian.
            ''' </summary>
            Public Property PK_EncEdc As Integer
            Public Property NomeAluno As String = ""
            ''' <summary>
            ''' The process number as text, "0" when the pupil has none.
            ''' </summary>
            Public Property NProcesso As String = ""
            Public Property NomeEncEducacao As String = ""
            ''' <summary>
            ''' The address, postal code and locality come from the guardian's record, not the
            ''' pupil's.
            ''' </summary>
            Public Property MoradaEE As String = ""
            Public Property CodigoPostalEE As String = ""
            Public Property LocalidadeEE As String = ""
            Public Property CicloEnsino As String = ""
            Public Property AnoLetivo As String = ""
            Public Property Turma As String = ""
            Public Property Ano As String = ""
            ''' <summary>
            ''' Taken from the enrolment's transitaextenso.
            ''' </summary>
            Public Property ResultadoFinal As String = ""
            Public Property EhSemestral As Boolean
            ''' <summary>
            ''' 2 for semester classes, otherwise 3.
            ''' </summary>
            Public Property NumMomentos As Integer
            Public Property SinteseGlobal1P As String = ""
            Public Property SinteseGlobal2P As String = ""
            Public Property SinteseGlobal3P As String = ""
            Public Property SinteseGlobal4P As String = ""
            ''' <summary>The enrolment's annotations (averbamentos) of the year.</summary>
            Public Property Alineas As String = ""
            ''' <summary>
            ''' Ordered by subject; each subject line is followed by its domain lines and then its
            ''' parameter lines.
            ''' </summary>
            Public Property Linhas As New List(Of Linha)
        End Class

        ''' <summary>
        ''' Turns query rows into a map from "key|periodo" to valor; a later row with the same key
        ''' overwrites an earlier one. Example: enrolment 12, subject 5, term 2 gives the key
        ''' "12|5|2". The table must have the columns periodo and valor.
        ''' </summary>
        Private Shared Function PorPeriodo(dt As DataTable, chave As Func(Of DataRow, String)) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)
            For Each r As DataRow In dt.Rows
                d(chave(r) & "|" & Db.I(r, "periodo")) = Db.Str(r, "valor")
            Next
            Return d
        End Function

        ''' <summary>
        ''' Looks up the value for a key and term, or "" when there is none; k must be built the
        ''' same way as PorPeriodo's chave.
        ''' </summary>
        Private Shared Function Val4(d As Dictionary(Of String, String), k As String, p As Integer) As String
            Return If(d.ContainsKey(k & "|" & p), d(k & "|" & p), "")
        End Function

        ''' <summary>
        ''' The records of the enrolments of a class: identification, guardian and his address, the
        ''' final result and annotations, the terms (semesters: 2, else 3) with the global syntheses,
        ''' and per subject the grades (avaliacaodisciplina), syntheses (apreciacaodisciplina) and
        ''' absences; with IncluirDominiosEParametros a line per domain (avaliacaodominio) and per
        ''' parameter (avaliacaoparametro) after the subject's.
        ''' </summary>
        Public Function Listar(d As Dados) As List(Of Formula)
            ' Checked once per class; every pupil's record shares the result.
            Dim semestral = InovarServices.Semestres.MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(d.IDTurma)
            ' Reads the pupils of the class. An empty IDsMatriculas makes cardinality 0, which
            ' selects the whole class. The inner join leaves out enrolments with no pupil record.
            ' The postal code is cp4-cp3, or cp4 alone when cp3 is null. Annotations are joined
            ' with "; " by term and then id. The order is class number, then name, and it becomes
            ' the order of the records.
            Dim alunos = Db.Q("SELECT m.pk_matricula, coalesce(a.nome, '') AS nome, coalesce(a.numeroprocesso, 0) AS processo, coalesce(m.fk_encarregadoeducacao, 0) AS fk_ee, " &
                              "coalesce(ee.nome, '') AS ee, coalesce(ee.residencia, '') AS morada, trim(coalesce(cp.cp4, '') || CASE WHEN cp.cp3 IS NULL THEN '' ELSE '-' || cp.cp3 END) AS cp, " &
                              "coalesce(cp.localidade, '') AS localidade, coalesce(m.transitaextenso, '') AS resultado, " &
                              "coalesce((SELECT string_agg(av.descricao, '; ' ORDER BY av.periodo, av.pk_averbamento) FROM averbamento av WHERE av.fk_matricula = m.pk_matricula), '') AS alineas " &
                              "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno LEFT JOIN encarregadoeducacao ee ON ee.pk_encarregadoeducacao = m.fk_encarregadoeducacao " &
                              "LEFT JOIN codigopostal cp ON cp.pk_codigopostal = ee.fk_codigopostal WHERE m.fk_turma = @t AND (cardinality(@m) = 0 OR m.pk_matricula = ANY(@m)) " &
                              "ORDER BY m.numeroordemturma, a.nome", "t", d.IDTurma, "m", Db.Arr(d.IDsMatriculas))
            ' All later queries are limited to these enrolments, so each table is read once for
            ' the whole class instead of once per pupil.
            Dim mats = Db.Arr(alunos.Rows.Cast(Of DataRow)().Select(Function(r) Db.I(r, "pk_matricula")))
            ' The class's curricular offer gives the subject list used for every pupil. Subjects
            ' are hidden only when mostranaimpressao is false (null shows them) and are ordered by
            ' matrix order, then name.
            Dim disciplinas = Db.Q("SELECT d.pk_disciplina, coalesce(d.nomeextenso, '') AS nome FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                                   "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE oc.fk_turma = @t AND coalesce(oc.mostranaimpressao, true) ORDER BY mc.ordem, d.nomeextenso", "t", d.IDTurma).Rows.Cast(Of DataRow)().ToList()
            ' DISTINCT ON with the id in descending order keeps the most recent grade per
            ' enrolment, subject and term. Intermediate grades are excluded, and a null intercalar
            ' counts as not intermediate.
            Dim notas = PorPeriodo(Db.Q("SELECT DISTINCT ON (fk_matricula, fk_disciplina, periodo) fk_matricula, fk_disciplina, periodo, coalesce(nota, '') AS valor FROM avaliacaodisciplina " &
                                        "WHERE fk_matricula = ANY(@m) AND NOT coalesce(intercalar, false) ORDER BY fk_matricula, fk_disciplina, periodo, pk_avaliacaodisciplina DESC", "m", mats),
                                   Function(r) Db.I(r, "fk_matricula") & "|" & Db.I(r, "fk_disciplina"))
            ' The same rule applied to subject syntheses: the latest non-intermediate text per
            ' enrolment, subject and term.
            Dim sinteses = PorPeriodo(Db.Q("SELECT DISTINCT ON (fk_matricula, fk_disciplina, periodo) fk_matricula, fk_disciplina, periodo, coalesce(texto, '') AS valor FROM apreciacaodisciplina " &
                                           "WHERE fk_matricula = ANY(@m) AND NOT coalesce(intercalar, false) ORDER BY fk_matricula, fk_disciplina, periodo, pk_apreciacaodisciplina DESC", "m", mats),
                                      Function(r) Db.I(r, "fk_matricula") & "|" & Db.I(r, "fk_disciplina"))
            ' Keyed by enrolment alone, since global syntheses have no subject; the latest one per
            ' term wins.
            Dim globais = PorPeriodo(Db.Q("SELECT DISTINCT ON (fk_matricula, periodo) fk_matricula, periodo, coalesce(apreciacaoglobal, '') AS valor FROM equipapedagogicasintese " &
                                          "WHERE fk_matricula = ANY(@m) ORDER BY fk_matricula, periodo, pk_equipapedagogicasintese DESC", "m", mats), Function(r) Db.I(r, "fk_matricula").ToString())
            ' Sums tempos separately for justified and unjustified absences of each enrolment and
            ' subject. Absences in subjects outside the offer are read but never looked up.
            Dim faltas = Db.Q("SELECT fk_matricula, fk_disciplina, sum(coalesce(tempos, 1)) FILTER (WHERE coalesce(justificada, false))::int AS fj, " &
                              "sum(coalesce(tempos, 1)) FILTER (WHERE NOT coalesce(justificada, false))::int AS fi FROM faltaaluno WHERE fk_matricula = ANY(@m) GROUP BY 1, 2", "m", mats) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "fk_matricula") & "|" & Db.I(r, "fk_disciplina"), Function(r) Tuple.Create(Db.I(r, "fj"), Db.I(r, "fi")))
            ' Loaded only when the flag is set; otherwise an empty list, so the domain loop adds
            ' nothing. Sorting by ordem and then name fixes the order of the groups below.
            Dim dominios = If(d.IncluirDominiosEParametros, Db.Q("SELECT fk_matricula, fk_disciplina, coalesce(dominio, '') AS dominio, periodo, coalesce(nota, '') AS valor, coalesce(ordem, 0) AS ordem " &
                                                                  "FROM avaliacaodominio WHERE fk_matricula = ANY(@m) ORDER BY ordem, dominio", "m", mats).Rows.Cast(Of DataRow)().ToList(), New List(Of DataRow))
            ' A parameter's subject comes from its curriculum matrix, through
            ' parametrocurriculodisciplina.
            Dim parametros = If(d.IncluirDominiosEParametros, Db.Q("SELECT ap.fk_matricula, mc.fk_disciplina, coalesce(p.parametro, '') AS parametro, ap.periodo, coalesce(ap.nota, '') AS valor " &
                                                                    "FROM avaliacaoparametro ap JOIN parametrocurriculodisciplina p ON p.pk_parametrocurriculodisciplina = ap.fk_parametrocurriculodisciplina " &
                                                                    "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = p.fk_matrizcurricular WHERE ap.fk_matricula = ANY(@m) ORDER BY p.ordem, p.parametro", "m", mats).Rows.Cast(Of DataRow)().ToList(), New List(Of DataRow))
            Dim res As New List(Of Formula)
            For Each a As DataRow In alunos.Rows
                Dim pkM = Db.I(a, "pk_matricula")
                Dim f As New Formula With {
                    .PK_Matricula = pkM, .PK_EncEdc = Db.I(a, "fk_ee"), .NomeAluno = Db.Str(a, "nome"), .NProcesso = Db.I(a, "processo").ToString(),
                    .NomeEncEducacao = Db.Str(a, "ee"), .MoradaEE = Db.Str(a, "morada"), .CodigoPostalEE = Db.Str(a, "cp"), .LocalidadeEE = Db.Str(a, "localidade"),
                    .ResultadoFinal = Db.Str(a, "resultado"), .Alineas = Db.Str(a, "alineas"), .EhSemestral = semestral, .NumMomentos = If(semestral, 2, 3)}
                ' Terms 1 to 4 are always read; lookups for terms that do not exist give "".
                If d.IncluirSintesesGlobais Then
                    f.SinteseGlobal1P = Val4(globais, pkM.ToString(), 1) : f.SinteseGlobal2P = Val4(globais, pkM.ToString(), 2)
                    f.SinteseGlobal3P = Val4(globais, pkM.ToString(), 3) : f.SinteseGlobal4P = Val4(globais, pkM.ToString(), 4)
                End If
                For Each ds In disciplinas
                    ' This key has the same form as the one built by the chave functions for
                    ' grades, syntheses and absences.
                    Dim k = pkM & "|" & Db.I(ds, "pk_disciplina")
                    ' A subject with no absences shows 0 and 0.
                    Dim fa = If(faltas.ContainsKey(k), faltas(k), Tuple.Create(0, 0))
                    Dim l As New Linha With {.Disciplina = Db.Str(ds, "nome"), .FaltasJ = fa.Item1, .FaltasI = fa.Item2,
                                             .Nota1P = Val4(notas, k, 1), .Nota2P = Val4(notas, k, 2), .Nota3P = Val4(notas, k, 3), .Nota4P = Val4(notas, k, 4)}
                    If d.IncluirSintesesDisciplinas Then
                        l.Sintese1P = Val4(sinteses, k, 1) : l.Sintese2P = Val4(sinteses, k, 2) : l.Sintese3P = Val4(sinteses, k, 3) : l.Sintese4P = Val4(sinteses, k, 4)
                    End If
                    f.Linhas.Add(l)
                    Dim pkD = Db.I(ds, "pk_disciplina")
                    ' Groups this pupil's domain rows for the subject by domain name. The groups
                    ' keep the order in which each name first appears in the sorted query.
                    For Each g In dominios.Where(Function(x) Db.I(x, "fk_matricula") = pkM AndAlso Db.I(x, "fk_disciplina") = pkD).GroupBy(Function(x) Db.Str(x, "dominio"))
                        ' For each term, the last row of the group in query order wins. For
                        ' example, two rows of the same domain in term 1 leave the value of the
                        ' later row.
                        Dim v = g.GroupBy(Function(x) Db.I(x, "periodo")).ToDictionary(Function(x) x.Key, Function(x) Db.Str(x.Last(), "valor"))
                        f.Linhas.Add(New Linha With {.Disciplina = l.Disciplina, .Dominio = g.Key, .ClassDominio1P = If(v.ContainsKey(1), v(1), ""), .ClassDominio2P = If(v.ContainsKey(2), v(2), ""),
                                                     .ClassDominio3P = If(v.ContainsKey(3), v(3), ""), .ClassDominio4P = If(v.ContainsKey(4), v(4), "")})
                    Next
                    ' Works the same way for parameters: one line per parameter name, with the
                    ' last value per term.
                    For Each g In parametros.Where(Function(x) Db.I(x, "fk_matricula") = pkM AndAlso Db.I(x, "fk_disciplina") = pkD).GroupBy(Function(x) Db.Str(x, "parametro"))
                        Dim v = g.GroupBy(Function(x) Db.I(x, "periodo")).ToDictionary(Function(x) x.Key, Function(x) Db.Str(x.Last(), "valor"))
                        f.Linhas.Add(New Linha With {.Disciplina = l.Disciplina, .Parametro = g.Key, .Classificacao1P = If(v.ContainsKey(1), v(1), ""), .Classificacao2P = If(v.ContainsKey(2), v(2), ""),
                                                     .Classificacao3P = If(v.ContainsKey(3), v(3), ""), .Classificacao4P = If(v.ContainsKey(4), v(4), "")})
                    Next
                Next
                ' Every selected pupil gets a record, with subject lines even when no grades
                ' exist.
                res.Add(f)
            Next
            Return res
        End Function

    End Class

End Namespace
