Imports System.ComponentModel

Namespace InovarServices.Angola

    ''' <summary>
    ''' The annotations (averbamentos) of Angolan schools, and the kinds of mention asked
    ''' (MPPT, AverbamentoAposavaliacao, Num, Português). Names the reports use for the same
    ''' annotation share its value and its description.
    ''' </summary>
    Public Enum AverbAngola
        ''' <summary>
        ''' Nenhum and its aliases share the value 0, the default of GetAverbamento's tipo and what
        ''' it returns when there is nothing to annotate. Because the aliases share a value,
        ''' Enum.TryParse of any of their names yields the same member.
        ''' </summary>
        <Description("")> Nenhum = 0
        <Description("")> None = 0
        <Description("")> Desconhecido = 0
        <Description("")> SemAvaliacao = 0
        ''' <summary>
        ''' Every name spelling a pass shares 3, so an averbamento row whose tipo holds any of these
        ''' names, matched case-insensitively, reads back as the same annotation that GetAverbamento
        ''' computes from the grades.
        ''' </summary>
        <Description("Transita")> Transita = 3
        <Description("Transita")> AptoParaTransitar = 3
        <Description("Transita")> Passa = 3
        <Description("Transita")> Aprovado = 3
        <Description("Transita")> PROMOVIDO_CAP = 3
        ''' <summary>
        ''' Apto (5) and NaoApto (6) are what the MPPT kind returns: the term average at or above
        ''' 10, or below it.
        ''' </summary>
        <Description("Apto")> Apto = 5
        <Description("Transita")> b = 3
        ''' <summary>
        ''' The failing names share 4, the value returned when more than two numeric grades fall
        ''' below 10.
        ''' </summary>
        <Description("Não Transita")> NaoTransita = 4
        <Description("Não Transita")> RETIDO_CAP = 4
        <Description("Não Transita")> SemTransição = 4
        <Description("Não Transita")> SemTransición = 4
        <Description("Não Apto")> NaoApto = 6
        <Description("Não Transita")> c = 4
        <Description("Não Transita")> RendimentoInsuficiente = 4
        <Description("Não Transita")> OutraReprovacao = 4
        ''' <summary>
        ''' Transferido (10) is also returned when the enrolment belongs to a class other than the
        ''' one asked for.
        ''' </summary>
        <Description("Transferido")> Transferido = 10
        <Description("Transferido")> TransferidoDuranteTrimestre = 10
        <Description("Transferido")> TransferenciaNestaTurma = 10
        <Description("Transferido")> TransferidoRetido = 10
        <Description("Transferido para o ensino particular")> TransferidoEnsinoParticular = 11
        <Description("Transferido com necessidades educativas especiais")> TransferidoComNecessidadesEducativasEspeciais = 12
        <Description("Anulou a matrícula")> Anulou = 13
        <Description("Anulou a matrícula")> ANULOU_MATRICULA = 13
        <Description("Suspensão de matrícula")> SuspensaoDeMatricula = 14
        <Description("Desistiu")> Desistiu = 15
        <Description("Desistiu")> Desistencia = 15
        <Description("Desistiu")> PerdeuEscolaridade = 15
        ''' <summary>
        ''' Every name sharing 16 means the admission came after the term began. GetAverbamento
        ''' returns it when datamatricula is later than that term's start date.
        ''' </summary>
        <Description("A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa")> DataAdmissao = 16
        <Description("A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa")> DataAdmissaoAluno = 16
        <Description("A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa")> DataDeAdmissaoPosterior = 16
        <Description("A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa")> ADMISSAO_FORA_DA_DATA = 16
        <Description("A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa")> InscritoTardiamente = 16
        <Description("A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa")> AluNCAoAdmNAvaSum = 16
        ''' <summary>
        ''' The exclusion names share 17. GetAverbamento returns FaltasInjustificadas when the
        ''' enrolment's situation text contains "exclu".
        ''' </summary>
        <Description("Excluído por faltas injustificadas")> FaltasInjustificadas = 17
        <Description("Excluído por faltas injustificadas")> Faltas = 17
        <Description("Excluído por faltas injustificadas")> Negativas_por_faltas = 17
        <Description("Excluído por faltas injustificadas")> ReprovacaoPorFalta = 17
        <Description("Excluído por faltas injustificadas")> Assiduidade = 17
        <Description("Excluído por faltas injustificadas")> FaltaAssiduidade = 17
        <Description("Excluído por faltas injustificadas")> FaltasInviabilizaramAvaliacaoSunativa = 17
        <Description("Excluído por faltas injustificadas")> ExcluidoApuramento = 17
        <Description("Excluído por faltas injustificadas")> Transita_Classe_Exclusao_Faltas = 17
        <Description("A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa")> FaltasPorDoenca = 18
        <Description("A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa")> DOENCA_PROLONGADA = 18
        <Description("A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa")> AltaDoenca = 18
        <Description("A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa")> DoencaSumativa = 18
        <Description("A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa")> FaltaDeAssiduidadePorDoencaProlongada = 18
        <Description("Aluno com currículo alternativo")> CurriculoAlternativo = 19
        <Description("Aluno com currículo alternativo")> CurrículoAlternativo = 19
        <Description("Aluno com currículo alternativo")> TurmaCurriculoAlternativo = 19
        <Description("Aluno com currículo alternativo")> NaoConcluiuACMF = 19
        <Description("Aprovado com currículo alternativo")> AprovadoComCurriculoAlternativo = 20
        <Description("Aluno com necessidades educativas especiais")> NecessidadesEducativasEspecificas = 21
        <Description("Aluno com necessidades educativas especiais")> NEE_ADAPTACOES_CURRICULARES = 21
        <Description("Aluno com necessidades educativas especiais")> NCEE = 21
        <Description("Aluno com necessidades educativas especiais")> CIF = 21
        ''' <summary>
        ''' The admitted-to-exam names share 22. Nothing in GetAverbamento computes this value; it
        ''' can only come from a recorded averbamento.
        ''' </summary>
        <Description("Admitido a exame")> Admitido = 22
        <Description("Admitido a exame")> AdmitidoAExame = 22
        <Description("Admitido a exame")> AdmitidoExame = 22
        <Description("Admitido a exame")> Admitido_A_Exame = 22
        <Description("Admitido a exame")> PasseAdmitidoAExame = 22
        <Description("Admitido a exame")> Exame = 22
        <Description("Não admitido a exame")> NAOADMITIDOAEXAME = 23
        <Description("Aprovado com disciplinas em falta")> AprovadoComDisciplinasEmFalta = 24
        <Description("Transita sem exame de recurso")> TRANSITA_SEM_EXAME_DE_RECURSO = 25
        <Description("Não esteve presente")> NaoEstevePresente = 26
        <Description("Antecipação de exames")> ANTECIPACAADOS = 27
        <Description("Assistente")> Assistente = 28
        <Description("Avaliação extraordinária")> AvaliacaoExtraordinaria = 29
        <Description("Contingência")> Contingencia = 30
        <Description("Dispensa")> Dispensa1 = 31
        <Description("Impossibilidade científica")> IMPOSSIBILIDADE_CIENTIFICA = 32
        <Description("Outros motivos ponderáveis")> OUTROS_MOTIVOS_PONDERAVEIS = 33
        <Description("Sem aptidão física")> SemAptidaoFisica = 34
        <Description("* Valor não calculado na média")> ValorNaoCalculadoMedia = 35
        <Description("* Provas já realizadas")> ProvasJaRealizadas = 36
        ''' <summary>
        ''' The last annotation value (37) stays below MPPT (101). GetAverbamento returns a recorded
        ''' tipo only when its value is below MPPT, so the asked kinds from 101 upwards are never
        ''' returned as annotations.
        ''' </summary>
        <Description("Vai com a média final aplicada")> VaiComMediaFinalAplicada = 37
        ''' <summary>Kind asked: by the average of the term's grades.</summary>
        MPPT = 101
        ''' <summary>Kind asked: after the evaluation, whether the student passes.</summary>
        AverbamentoAposavaliacao = 102
        ''' <summary>Kind asked: a mention for a numeric scale.</summary>
        Num = 103
        ''' <summary>Kind asked: a mention for the subject Portuguese.</summary>
        Português = 104
    End Enum

    ''' <summary>When the annotation is asked: a term (1 to 3) or one of the year's moments.</summary>
    Public Enum MomentoAverbamento
        ''' <summary>
        ''' Periodo1 to Periodo3 equal the term numbers 1 to 3. GetAverbamento takes periodo as a
        ''' plain integer and treats any value outside 1..3 as the third term.
        ''' </summary>
        Periodo1 = 1
        Periodo2 = 2
        Periodo3 = 3
        Transicao = 4
        Final = 5
        FinalAno = 6
        AnoAvaliacao = 7
        EMISSAO_REGISTO_BIOGRAFICO = 8
    End Enum

    ''' <summary>
    ''' The annotations of Angolan schools (0-20 scale). An annotation recorded for the enrolment
    ''' and term (table averbamento, its tipo naming the annotation) wins; otherwise the
    ''' enrolment's situation (transferred, cancelled, gave up, excluded, suspended), an admission
    ''' after the term began, then the grades: by average (MPPT) apt when the average of the
    ''' term's grades is at least 10; at the end of the year (or after the evaluation) passes with
    ''' at most two grades below 10.
    ''' </summary>
    Partial Public Class CalculoDeAverbamentosAngola

        ''' <summary>
        ''' Returns the first answer found in a fixed order: recorded annotation, situation, class
        ''' change, late admission, then grades. An earlier match hides every later one.
        ''' </summary>
        Public Function GetAverbamento(pkMatricula As Integer, pkTurma As Integer, periodo As Integer, Optional tipo As AverbAngola = AverbAngola.Nenhum) As AverbAngola
            ' Any period outside 1..3, such as 0 or 5, is read as the third term for all lookups.
            ' Example: periodo 5 queries averbamento and the grades with periodo 3.
            Dim termo = If(periodo >= 1 AndAlso periodo <= 3, periodo, 3)
            ' When several annotations are recorded for the term, the newest by data wins. Rows
            ' without a date come last, and ties go to the highest key.
            Dim registado = Db.S("SELECT tipo FROM averbamento WHERE fk_matricula = @m AND periodo = @p AND coalesce(tipo, '') <> '' ORDER BY data DESC NULLS LAST, pk_averbamento DESC LIMIT 1",
                                 "m", pkMatricula, "p", termo)
            Dim lido As AverbAngola
            ' TryParse ignores case and surrounding spaces, which Trim removes. Text that names no
            ' member leaves the recorded row ignored and falls through to the computed rules.
            If registado IsNot Nothing AndAlso [Enum].TryParse(CStr(registado).Trim(), True, lido) AndAlso lido < AverbAngola.MPPT Then Return lido

            ' The CASE picks the start date of the asked term from the school year of the
            ' enrolment's class. ORDER BY pk_anolectivo LIMIT 1 keeps one row if that year appears
            ' more than once.
            Dim dt = Db.Q("SELECT m.fk_turma, m.datamatricula, lower(coalesce(s.descricao, '')) AS situacao, " &
                          "CASE @p WHEN 1 THEN a.p1datainicio WHEN 2 THEN a.p2datainicio ELSE a.p3datainicio END AS inicio " &
                          "FROM matricula m LEFT JOIN situacaodamatricula s ON s.pk_situacaodamatricula = m.fk_situacaodamatricula " &
                          "LEFT JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN anolectivo a ON a.ano = t.anolectivo " &
                          "WHERE m.pk_matricula = @m ORDER BY a.pk_anolectivo LIMIT 1", "m", pkMatricula, "p", termo)
            ' An unknown enrolment gets no annotation.
            If dt.Rows.Count = 0 Then Return AverbAngola.Nenhum
            Dim r = dt.Rows(0)
            Dim situacao = Db.Str(r, "situacao")
            ' Checked first, so a transfer outranks cancellation, giving up or exclusion words in
            ' the same situation text. A situation mentioning "particular" maps to the
            ' private-school transfer.
            If situacao.Contains("transf") Then Return If(situacao.Contains("particular"), AverbAngola.TransferidoEnsinoParticular, AverbAngola.Transferido)
            ' A pkTurma of 0, or an enrolment with no class, skips this check. Otherwise an
            ' enrolment now in another class counts as transferred out of the one asked.
            If pkTurma <> 0 AndAlso Db.I(r, "fk_turma") <> 0 AndAlso Db.I(r, "fk_turma") <> pkTurma Then Return AverbAngola.Transferido
            If situacao.Contains("anul") Then Return AverbAngola.Anulou
            If situacao.Contains("desist") OrElse situacao.Contains("abandon") Then Return AverbAngola.Desistiu
            If situacao.Contains("exclu") Then Return AverbAngola.FaltasInjustificadas
            If situacao.Contains("suspen") Then Return AverbAngola.SuspensaoDeMatricula
            ' Both dates must be known; a missing one skips the late-admission rule.
            Dim admissao = Db.DN(r, "datamatricula"), inicio = Db.DN(r, "inicio")
            ' Only a later day counts. Admission on the term's first day is not late, because both
            ' sides are compared as dates.
            If admissao.HasValue AndAlso inicio.HasValue AndAlso admissao.Value.Date > inicio.Value.Date Then Return AverbAngola.DataAdmissao

            ' Grades decide only for the year's end, meaning the third term or a period outside
            ' 1..3, or when the MPPT or after-evaluation kind is asked. Terms 1 and 2 without
            ' these kinds give Nenhum.
            Dim fimDoAno = periodo < 1 OrElse periodo >= 3 OrElse tipo = AverbAngola.MPPT OrElse tipo = AverbAngola.AverbamentoAposavaliacao
            If Not fimDoAno Then Return AverbAngola.Nenhum
            Dim notas = AvaliacaoPorAlunoBase.NotasNumericas(pkMatricula, termo)
            ' With no numeric grade for the term, nothing is decided.
            If notas.Count = 0 Then Return AverbAngola.Nenhum
            ' Example: grades 9, 11, 12 average 10.67, giving Apto. Grades 8, 9, 12 average 9.67,
            ' giving NaoApto.
            If tipo = AverbAngola.MPPT Then Return If(notas.Average() >= 10, AverbAngola.Apto, AverbAngola.NaoApto)
            ' Up to two grades below 10 still pass. For grades 8, 9, 12, 14 two are below 10,
            ' giving Transita; for 8, 9, 9, 14 three are, giving NaoTransita.
            Return If(notas.Where(Function(n) n < 10).Count() <= 2, AverbAngola.Transita, AverbAngola.NaoTransita)
        End Function

    End Class

    ''' <summary>The evaluation of one subject of a student of an Angolan school, grades as written (0-20 or a text), absences in lesson times.</summary>
    Partial Public Class DisciplinaAvaliar
        Public Property DisciplinaId As Integer
        Public Property Disciplina As String = ""
        Public Property Abreviatura As String = ""
        Public Property GrupoId As Integer
        ''' <summary>
        ''' The grade fields hold what Valor returns: a Double for a numeric grade, else the text as
        ''' recorded, with "" when there is none.
        ''' </summary>
        Public Property MAC1 As Object = ""
        Public Property MAC2 As Object = ""
        Public Property MAC3 As Object = ""
        Public Property CPP1 As Object = ""
        Public Property CPP2 As Object = ""
        Public Property CPP3 As Object = ""
        Public Property CT1 As Object = ""
        Public Property CT2 As Object = ""
        Public Property CT3 As Object = ""
        Public Property MT1 As Object = ""
        Public Property MT2 As Object = ""
        Public Property MT3 As Object = ""
        ''' <summary>
        ''' The names ending in 3 (CPE3, CF3, CAP3, CR3) are filled with the same values as their
        ''' plain counterparts.
        ''' </summary>
        Public Property CPE As Object = ""
        Public Property CPE3 As Object = ""
        Public Property CF As Object = ""
        Public Property CF3 As Object = ""
        Public Property CAP As Object = ""
        Public Property CAP3 As Object = ""
        Public Property CR As Object = ""
        Public Property CR3 As Object = ""
        Public Property MF As Object = ""
        Public Property MFD As Object = ""
        ''' <summary>
        ''' Absences per term in lesson times: FJ for justified ones, FI for the rest. A term with
        ''' no absences keeps 0.
        ''' </summary>
        Public Property FJ1 As Integer
        Public Property FJ2 As Integer
        Public Property FJ3 As Integer
        Public Property FI1 As Integer
        Public Property FI2 As Integer
        Public Property FI3 As Integer
    End Class

    ''' <summary>A student of an Angolan school with the evaluation of each subject of the class.</summary>
    Partial Public Class AlunoAvaliar
        Public Property AlunoId As Integer
        Public Property MatriculaId As Integer
        Public Property TurmaId As Integer
        Public Property Nome As String = ""
        Public Property NumeroProcesso As Integer
        Public Property Numero As Integer
        Public Property SituacaoId As Integer
        Public Property DataSituacao As Date?
        ''' <summary>
        ''' Filled by GetAluno with one entry per subject offered to the class, in curricular-matrix
        ''' order.
        ''' </summary>
        Public Property Disciplinas As New List(Of DisciplinaAvaliar)
        ''' <summary>The same evaluations as Disciplinas.</summary>
        Public ReadOnly Property Notas As List(Of DisciplinaAvaliar)
            Get
                ' Returns the same list instance, so items added or changed through Notas also
                ' show in Disciplinas.
                Return Disciplinas
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Loads a student's evaluation in a class: the components recorded per term (table
    ''' angolacomponente: MAC, CPP, CT, CPE, CR), the term grade of avaliacaodisciplina where no
    ''' CT is recorded, and the absences of each term. Derived values: CT = (MAC + CPP) / 2 when
    ''' only those are recorded; MT of a term = average of the CTs up to it; CF = MT3; CAP = 60% CF
    ''' + 40% CPE when there is an exam grade, CF otherwise; MF = CAP rounded; MFD the CR when the
    ''' student sat the appeal exam, MF otherwise.
    ''' </summary>
    Partial Public MustInherit Class AvaliacaoPorAlunoBase

        ''' <summary>Weight of the continuous term grade in the annual grade when there is an exam.</summary>
        Protected Overridable ReadOnly Property PesoCF As Double
            Get
                ' Example with 0.6: CF 13.75 and CPE 10 give 13.75 × 0.6 + 10 × 0.4 = 12.25.
                Return 0.6
            End Get
        End Property

        ''' <summary>
        ''' Loads the pupil and his latest enrolment in the class, then the recorded components, the
        ''' term grades that fill missing CTs, and the absences per term. From these it builds one
        ''' DisciplinaAvaliar per offered subject.
        ''' </summary>
        Public Function GetAluno(idAluno As Integer, anoLectivo As Integer, idTurma As Integer) As AlunoAvaliar
            ' Returned with only the ids when the pupil does not exist.
            Dim a As New AlunoAvaliar With {.AlunoId = idAluno, .TurmaId = idTurma}
            ' The enrolment is left-joined on the class, so a pupil without an enrolment there
            ' still yields his name and process number. With several enrolments in the class, the
            ' one with the highest key is used.
            Dim dt = Db.Q("SELECT m.pk_matricula, coalesce(m.numero, 0) AS numero, coalesce(m.fk_situacaodamatricula, 0) AS situacao, m.datasituacao, " &
                          "coalesce(m.fk_nivel, 0) AS nivel, (coalesce(m.cei, false) OR coalesce(m.alunocomnee, false)) AS nee, " &
                          "coalesce(i.nome, '') AS nome, coalesce(i.numeroprocesso, 0) AS processo FROM identaluno i " &
                          "LEFT JOIN matricula m ON m.fk_aluno = i.pk_identaluno AND m.fk_turma = @t " &
                          "WHERE i.pk_identaluno = @a ORDER BY m.pk_matricula DESC LIMIT 1", "a", idAluno, "t", idTurma)
            If dt.Rows.Count = 0 Then Return a
            Dim r = dt.Rows(0)
            a.MatriculaId = Db.I(r, "pk_matricula") : a.Numero = Db.I(r, "numero") : a.SituacaoId = Db.I(r, "situacao")
            a.DataSituacao = Db.DN(r, "datasituacao") : a.Nome = Db.Str(r, "nome") : a.NumeroProcesso = Db.I(r, "processo")
            a.NivelId = Db.I(r, "nivel") : a.CEIOuNEE = Db.B(r, "nee")

            ' Keys take the form "subject|term|COMPONENT"; components are upper-cased in SQL so
            ' lookups match regardless of case. A later row with the same key overwrites an
            ' earlier one.
            Dim comps As New Dictionary(Of String, String)
            For Each c As DataRow In Db.Q("SELECT fk_disciplina, periodo, upper(componente) AS componente, coalesce(valor, '') AS valor FROM angolacomponente WHERE fk_matricula = @m",
                                          "m", a.MatriculaId).Rows
                comps(Db.I(c, "fk_disciplina") & "|" & Db.I(c, "periodo") & "|" & Db.Str(c, "componente")) = Db.Str(c, "valor").Trim()
            Next
            ' The term grade fills the CT slot only when no CT component was recorded, so a
            ' recorded CT always wins.
            For Each c As DataRow In Db.Q("SELECT fk_disciplina, periodo, coalesce(nota, '') AS nota FROM avaliacaodisciplina WHERE fk_matricula = @m AND periodo BETWEEN 1 AND 3",
                                          "m", a.MatriculaId).Rows
                Dim k = Db.I(c, "fk_disciplina") & "|" & Db.I(c, "periodo") & "|CT"
                If Not comps.ContainsKey(k) Then comps(k) = Db.Str(c, "nota").Trim()
            Next
            Dim faltas As New Dictionary(Of String, Integer)
            ' Each absence is assigned to a term by date, using that year's three term ranges.
            ' Absences outside every range are not counted, and a null tempos counts as one lesson
            ' time.
            For Each c As DataRow In Db.Q("SELECT f.fk_disciplina, p.n AS periodo, sum(CASE WHEN f.justificada THEN coalesce(f.tempos, 1) ELSE 0 END) AS fj, " &
                                          "sum(CASE WHEN f.justificada THEN 0 ELSE coalesce(f.tempos, 1) END) AS fi FROM faltaaluno f " &
                                          "JOIN (SELECT 1 AS n, p1datainicio AS i, p1datafim AS f FROM anolectivo WHERE ano = @y UNION ALL " &
                                          "SELECT 2, p2datainicio, p2datafim FROM anolectivo WHERE ano = @y UNION ALL " &
                                          "SELECT 3, p3datainicio, p3datafim FROM anolectivo WHERE ano = @y) p ON f.data >= p.i::date AND f.data <= p.f::date " &
                                          "WHERE f.fk_matricula = @m GROUP BY f.fk_disciplina, p.n", "m", a.MatriculaId, "y", anoLectivo).Rows
                faltas(Db.I(c, "fk_disciplina") & "|" & Db.I(c, "periodo") & "|FJ") = CInt(c("fj"))
                faltas(Db.I(c, "fk_disciplina") & "|" & Db.I(c, "periodo") & "|FI") = CInt(c("fi"))
            Next

            ' Only subjects in the class's curricular offer are listed. Components or grades of
            ' other subjects are loaded but never read.
            For Each d As DataRow In Db.Q("SELECT d.pk_disciplina, coalesce(d.nomeextenso, d.nome, '') AS nome, coalesce(d.nomereduzido, '') AS sigla, " &
                                          "coalesce(mc.fk_grupoopcaodisciplinar, 0) AS grupo FROM ofertacurricular oc " &
                                          "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                          "WHERE oc.fk_turma = @t ORDER BY mc.ordem, d.nomeextenso", "t", idTurma).Rows
                Dim id = Db.I(d, "pk_disciplina")
                ' Both lookups capture the current subject id. A missing component reads as "" and
                ' missing absences as 0.
                Dim v = Function(p As Integer, comp As String) As String
                            Dim s As String = Nothing
                            Return If(comps.TryGetValue(id & "|" & p & "|" & comp, s), s, "")
                        End Function
                Dim f = Function(p As Integer, comp As String) As Integer
                            Dim n As Integer
                            Return If(faltas.TryGetValue(id & "|" & p & "|" & comp, n), n, 0)
                        End Function
                ' Each term's CT comes from the recorded CT, else MAC and CPP combined by Ct.
                Dim ct1 = Ct(v(1, "CT"), v(1, "MAC"), v(1, "CPP")), ct2 = Ct(v(2, "CT"), v(2, "MAC"), v(2, "CPP")), ct3 = Ct(v(3, "CT"), v(3, "MAC"), v(3, "CPP"))
                ' CF is the average of the numeric CTs of the three terms, and the same value is
                ' shown as MT3. CPE and CR are read from the third term only.
                Dim cf = Media({ct1, ct2, ct3}), cpe = v(3, "CPE"), cr = v(3, "CR")
                Dim cap = Me.Cap(cf, cpe)
                ' MF rounds CAP half away from zero: 12.5 gives 13, and 11.88 gives 12. A text CAP
                ' is kept as text.
                Dim mf = If(IsNumeric(cap), Math.Round(Num(cap), 0, MidpointRounding.AwayFromZero).ToString(Globalization.CultureInfo.InvariantCulture), cap)
                Dim x As New DisciplinaAvaliar With {.DisciplinaId = id, .Disciplina = Db.Str(d, "nome"), .GrupoId = Db.I(d, "grupo"),
                    .Abreviatura = If(Db.Str(d, "sigla") <> "", Db.Str(d, "sigla"), Db.Str(d, "nome")),
                    .MAC1 = Valor(v(1, "MAC")), .MAC2 = Valor(v(2, "MAC")), .MAC3 = Valor(v(3, "MAC")),
                    .CPP1 = Valor(v(1, "CPP")), .CPP2 = Valor(v(2, "CPP")), .CPP3 = Valor(v(3, "CPP")),
                    .CT1 = Valor(ct1), .CT2 = Valor(ct2), .CT3 = Valor(ct3),
                    .MT1 = Valor(Media({ct1})), .MT2 = Valor(Media({ct1, ct2})), .MT3 = Valor(cf),
                    .CF = Valor(cf), .CF3 = Valor(cf), .CPE = Valor(cpe), .CPE3 = Valor(cpe), .CAP = Valor(cap), .CAP3 = Valor(cap),
                    .CR = Valor(cr), .CR3 = Valor(cr), .MF = Valor(mf), .MFD = Valor(If(IsNumeric(cr), cr, mf)),
                    .FJ1 = f(1, "FJ"), .FJ2 = f(2, "FJ"), .FJ3 = f(3, "FJ"), .FI1 = f(1, "FI"), .FI2 = f(2, "FI"), .FI3 = f(3, "FI")}
                a.Disciplinas.Add(x)
            Next
            Return a
        End Function

        ''' <summary>The same evaluation (the 2021 rules weigh the continuous grade as the 2015 ones).</summary>
        Public Function GetAluno2021(idAluno As Integer, anoLectivo As Integer, idTurma As Integer) As AlunoAvaliar
            ' The grading rule comes from the instance's PesoCF, so this gives the same result as
            ' GetAluno on the same object.
            Return GetAluno(idAluno, anoLectivo, idTurma)
        End Function

        ''' <summary>A grade as kept: a Double when it is a number, else the text.</summary>
        Friend Shared Function Valor(s As String) As Object
            ' Comma and point decimals both become a Double through Num.
            If IsNumeric(s) Then Return Num(s)
            ' A Nothing text is kept as "".
            Return If(s, "")
        End Function

        Private Shared Function Num(s As String) As Double
            ' Replacing the comma lets "12,5" parse as 12.5 whatever the current culture.
            Return Double.Parse(s.Replace(",", "."), Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Texto(d As Double) As String
            ' Derived values are kept as text with at most two decimals, in invariant format:
            ' 11.875 becomes "11.88".
            Return Math.Round(d, 2, MidpointRounding.AwayFromZero).ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' A recorded CT, even a text one, wins. Example: MAC 12 and CPP 15 give "13.5".
        ''' </summary>
        Private Shared Function Ct(registado As String, mac As String, cpp As String) As String
            If registado <> "" Then Return registado
            If IsNumeric(mac) AndAlso IsNumeric(cpp) Then Return Texto((Num(mac) + Num(cpp)) / 2)
            ' With only one numeric part, that part is the CT. If neither is numeric, CPP is
            ' returned as it is, text or "".
            If IsNumeric(mac) Then Return mac
            Return cpp
        End Function

        Private Shared Function Media(cts As String()) As String
            ' Text entries are skipped: "13.5", "14" and "" average to "13.75".
            Dim n = cts.Where(Function(c) IsNumeric(c)).Select(Function(c) Num(c)).ToList()
            ' With no numeric CT, the last non-empty entry is returned, so a text grade carries
            ' through to CF. All-empty input gives "".
            If n.Count = 0 Then Return If(cts.LastOrDefault(Function(c) c <> ""), "")
            Return Texto(n.Average())
        End Function

        Private Function Cap(cf As String, cpe As String) As String
            ' A text CF stays as CAP, and no exam is weighed in.
            If Not IsNumeric(cf) Then Return If(cf, "")
            ' Without a numeric exam grade, CAP equals CF.
            If Not IsNumeric(cpe) Then Return cf
            ' The two weights always add up to 1: 0.6 and 0.4 here, 0.5 and 0.5 in
            ' AvaliacaoPorAluno2025.
            Return Texto(Num(cf) * PesoCF + Num(cpe) * (1 - PesoCF))
        End Function

        ''' <summary>The numeric grades of an enrolment in a term (recorded CT, else the term grade).</summary>
        Friend Shared Function NotasNumericas(pkMatricula As Integer, periodo As Integer) As List(Of Double)
            Dim l As New List(Of Double)
            ' Starts from the term-grade rows, and a recorded CT component replaces each row's
            ' nota. A subject that has a CT component but no avaliacaodisciplina row for the term
            ' is not included.
            For Each r As DataRow In Db.Q("SELECT coalesce((SELECT c.valor FROM angolacomponente c WHERE c.fk_matricula = av.fk_matricula AND c.fk_disciplina = av.fk_disciplina " &
                                          "AND c.periodo = av.periodo AND upper(c.componente) = 'CT' LIMIT 1), av.nota, '') AS nota FROM avaliacaodisciplina av " &
                                          "WHERE av.fk_matricula = @m AND av.periodo = @p", "m", pkMatricula, "p", periodo).Rows
                Dim s = Db.Str(r, "nota").Trim()
                ' Text grades are dropped, so GetAverbamento counts and averages only numeric
                ' ones.
                If IsNumeric(s) Then l.Add(Num(s))
            Next
            Return l
        End Function

    End Class

    ''' <summary>The evaluation under the 2015 rules.</summary>
    Public Class AvaliacaoPorAluno
        Inherits AvaliacaoPorAlunoBase
    End Class

    ''' <summary>The evaluation under the 2021 rules.</summary>
    Public Class AvaliacaoPorAluno2021
        Inherits AvaliacaoPorAlunoBase
    End Class

    ''' <summary>The evaluation under the 2025 rules: the exam weighs half of the annual grade.</summary>
    Public Class AvaliacaoPorAluno2025
        Inherits AvaliacaoPorAlunoBase

        ''' <summary>
        ''' With 0.5, CF 13.75 and CPE 10 give 11.875, kept as "11.88", so MF is 12.
        ''' </summary>
        Protected Overrides ReadOnly Property PesoCF As Double
            Get
                ' The exam weight is 1 − 0.5 = 0.5 in Cap.
                Return 0.5
            End Get
        End Property
    End Class

End Namespace

Namespace InovarServices.Angola.Avaliacao

    ''' <summary>A subject's evaluation, as the pauta of exams reads it.</summary>
    Partial Public Class AvaliacaoDisciplina
        Inherits DisciplinaAvaliar
    End Class

End Namespace
