Imports InovarServices.DALDTOs
Imports MembershipRolesProfiles.RGPD

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The options of the enrolment forms (boletins de matrícula / renovação).</summary>
    Partial Public Class InputBoletimMatricula
        ''' <summary>
        ''' Each id is matched in the SQL both as an enrolment key (in any class) and as a student
        ''' key (only within TurmaId). Nothing or an empty list prints every enrolment of TurmaId.
        ''' </summary>
        Public Property AlunosId As List(Of Integer)
        ''' <summary>
        ''' The class whose enrolments are printed when AlunosId is empty. It also limits the
        ''' matches made by student key.
        ''' </summary>
        Public Property TurmaId As Integer
        ''' <summary>
        ''' Passed to RelatorioTelerik.Novo as the report's identifier.
        ''' </summary>
        Public Property Id As String = ""
        Public Property ContentType As InovarMais.Core.Shared.DownloadContentType
        ''' <summary>
        ''' True gives the title "Boletim de Matrícula"; false gives "Renovação de Matrícula".
        ''' </summary>
        Public Property BoletimNoTitulo As Boolean
        ''' <summary>
        ''' When not empty, added to every student's section as an "Observações" row.
        ''' </summary>
        Public Property Comentario As String = ""
        ''' <summary>
        ''' When not empty, added as the last row of every section. Its label is TituloTextoRodape,
        ''' or "Nota" when that is empty.
        ''' </summary>
        Public Property TextoRodape As String = ""
        Public Property TituloTextoRodape As String = ""
        ''' <summary>
        ''' Adds a row saying whether the enrolment has a subject whose short name starts with "EMR"
        ''' (see TemDisciplina).
        ''' </summary>
        Public Property MostraMoral As Boolean
        ''' <summary>
        ''' When true, the father and mother rows are left out. The guardian's rows are still
        ''' printed.
        ''' </summary>
        Public Property ApenasDadosDoAlunoEEncEdc As Boolean
        ''' <summary>
        ''' Master switch for the exit authorisation. The six MostraAutorizacaoSaida_ flags below
        ''' are read only when this one is true.
        ''' </summary>
        Public Property MostraAutorizacaoSaida As Boolean
        Public Property MostraAutorizacaoSaida_Acompanhado As Boolean
        Public Property MostraAutorizacaoSaida_Furos As Boolean
        Public Property MostraAutorizacaoSaida_HoraAlmoco As Boolean
        Public Property MostraAutorizacaoSaida_Intervalos As Boolean
        Public Property MostraAutorizacaoSaida_Livre As Boolean
        Public Property MostraAutorizacaoSaida_UltimoTempo As Boolean
        ''' <summary>
        ''' Lists the guardian's consent codes. This needs a guardian on the enrolment (fk_ee above
        ''' 0).
        ''' </summary>
        Public Property MostraConsentimentos As Boolean
        ''' <summary>
        ''' Adds the guardian's codigoenquadramento as an "Enquadramento" row.
        ''' </summary>
        Public Property MostraEnquadramento As Boolean
        Public Property LegendaFolhaSeparada As Boolean
        ''' <summary>
        ''' Shifts the printed school year forward by one. A class of year Y is shown as (Y+1)/(Y+2)
        ''' instead of Y/(Y+1).
        ''' </summary>
        Public Property MostraAnoSeguinte As Boolean
    End Class

    ''' <summary>
    ''' The enrolment forms: one section per enrolment (the ids given, or every enrolment of
    ''' the class when none) with the student, his parents and guardian, the class, the
    ''' options chosen and the consents; logged as a consultation of their data.
    ''' </summary>
    Friend Module BoletimMatricula

        ''' <summary>
        ''' Builds one three-column table of field and value rows for every matched enrolment. The
        ''' rows are grouped by the student's name in the Aluno column. The table goes into a report
        ''' titled by BoletimNoTitulo, the matched students are passed to RelatorioTelerik.Regista,
        ''' and the exported bytes are returned. In the code shown, the optional parameters are set
        ''' only by the EB100 and EB017M wrappers; EB007 and EB017 use the defaults, so they print
        ''' no questionnaire and no articulated-teaching row.
        ''' </summary>
        Friend Function Imprime(input As InputBoletimMatricula, ip As String, modulo As String, vista As String, ent As RGPD_LOG_Entidade, Optional questionarios As Boolean = False,
                                Optional anoLetivo As Integer = 0, Optional comRespostas As Boolean = False, Optional ensinoArticulado As Boolean = False) As Byte()
            ' A null id list is treated as empty, which makes the WHERE clause fall back to the
            ' whole class.
            Dim ids = If(input.AlunosId, New List(Of Integer))
            ' With ids given, a row matches when its pk_matricula is in the list, or when its
            ' fk_aluno is in the list and it is in TurmaId. With ids {15} and class 7, this
            ' selects enrolment 15 wherever it is, plus student 15's enrolments in class 7. Every
            ' text column is coalesced, so the rows below never hold nulls there. fk_ee is 0 when
            ' there is no guardian. The document is the cedula, then the bi, then the passport.
            ' Rows are ordered by class number, then name.
            Dim dados = QA("SELECT m.pk_matricula, m.fk_aluno, coalesce(i.nome, '') AS nome, i.nascimento, coalesce(i.sexo, '') AS sexo, coalesce(i.numeroprocesso, 0) AS processo, " &
                             "coalesce(i.cedula, i.bi::text, i.passaporte, '') AS documento, coalesce(i.nfiscal::text, '') AS nif, coalesce(i.residencia, '') AS morada, " &
                             "coalesce(i.telefone1, '') AS telefone, coalesce(i.telemovel, '') AS telemovel, coalesce(i.email, '') AS email, coalesce(i.pai, '') AS pai, coalesce(i.mae, '') AS mae, " &
                             "coalesce(i.telemovel_pai, '') AS telpai, coalesce(i.telemovel_mae, '') AS telmae, coalesce(e.pk_encarregadoeducacao, 0) AS fk_ee, coalesce(e.nome, '') AS ee, " &
                             "coalesce(e.residencia, '') AS moradaee, coalesce(nullif(e.telemovel, ''), e.telefone, '') AS telee, coalesce(e.email, '') AS emailee, coalesce(e.codigoenquadramento, '') AS enquadramento, " &
                             "trim(coalesce(a.designacao, '') || ' ' || coalesce(t.designacao, '')) AS turma, t.anolectivo, coalesce(m.autorizasair, false) AS autorizasair, coalesce(m.observacoes, '') AS observacoes, coalesce(m.ensinoarticulado, false) AS ensinoarticulado " &
                             "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                             "LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao " &
                             "WHERE (cardinality(@ids) > 0 AND (m.pk_matricula = ANY(@ids) OR (m.fk_aluno = ANY(@ids) AND m.fk_turma = @t))) OR (cardinality(@ids) = 0 AND m.fk_turma = @t) " &
                             "ORDER BY m.numeroordemturma, i.nome", "ids", ids.ToArray(), "t", input.TurmaId)
            Dim titulo = If(input.BoletimNoTitulo, "Boletim de Matrícula", "Renovação de Matrícula")
            Dim rpt = RelatorioTelerik.Novo(input.Id, titulo)
            ' Uses a long format, one DataRow per printed field, rather than one column per field.
            ' This is why the optional fields can be added or skipped per student without changing
            ' the schema.
            Dim linhas As New DataTable("Boletim")
            For Each c In {"Aluno", "Campo", "Valor"}
                linhas.Columns.Add(c, GetType(String))
            Next
            ' Gets one entry per matched enrolment, so a student matched through two enrolments is
            ' listed twice. The list is only used for the data-consultation log.
            Dim alunos As New List(Of Integer)
            For Each r As DataRow In dados.Rows
                alunos.Add(Db.I(r, "fk_aluno"))
                Dim nome = Db.Str(r, "nome")
                ' anolectivo is the first calendar year of the school year, so Y prints as
                ' "Y/Y+1". With MostraAnoSeguinte it prints as "Y+1/Y+2".
                Dim ano = If(input.MostraAnoSeguinte, Db.I(r, "anolectivo") + 1, Db.I(r, "anolectivo"))
                ' The lambda captures this iteration's nome, so every field row it adds carries
                ' the current student's name in the Aluno column.
                Dim add = Sub(campo As String, valor As String) linhas.Rows.Add(nome, campo, valor)
                add("Ano letivo", ano & "/" & (ano + 1))
                add("Turma", Db.Str(r, "turma"))
                add("N.º de processo", CStr(Db.I(r, "processo")))
                add("Nome", nome)
                ' A missing birth date gives an empty value instead of a formatted "dd-MM-yyyy"
                ' date.
                Dim nasc = Db.DN(r, "nascimento")
                add("Data de nascimento", If(nasc.HasValue, nasc.Value.ToString("dd-MM-yyyy"), ""))
                add("Sexo", Db.Str(r, "sexo"))
                add("Documento de identificação", Db.Str(r, "documento"))
                add("NIF", Db.Str(r, "nif"))
                add("Morada", Db.Str(r, "morada"))
                add("Telefone", Db.Str(r, "telefone")) : add("Telemóvel", Db.Str(r, "telemovel")) : add("Email", Db.Str(r, "email"))
                If Not input.ApenasDadosDoAlunoEEncEdc Then
                    add("Pai", Db.Str(r, "pai")) : add("Telemóvel do pai", Db.Str(r, "telpai"))
                    add("Mãe", Db.Str(r, "mae")) : add("Telemóvel da mãe", Db.Str(r, "telmae"))
                End If
                add("Encarregado de educação", Db.Str(r, "ee")) : add("Morada do encarregado de educação", Db.Str(r, "moradaee"))
                add("Contacto do encarregado de educação", Db.Str(r, "telee")) : add("Email do encarregado de educação", Db.Str(r, "emailee"))
                If input.MostraEnquadramento Then add("Enquadramento", Db.Str(r, "enquadramento"))
                ' Runs one count query per enrolment, so a whole class costs one extra query per
                ' student.
                If input.MostraMoral Then add("Educação Moral e Religiosa", TemDisciplina(Db.I(r, "pk_matricula"), "EMR"))
                ' Only the EB100 wrapper sets ensinoArticulado. The value comes from
                ' matricula.ensinoarticulado, which the SQL coalesces to false.
                If ensinoArticulado Then add("Ensino articulado", If(Db.B(r, "ensinoarticulado"), "Sim", "Não"))
                If input.MostraAutorizacaoSaida Then
                    ' The stored authorisation is printed as Sim/Não. Each detail option chosen
                    ' below prints as blank "Sim [ ]  Não [ ]" boxes to be filled in by hand.
                    add("Autoriza a saída da escola", If(Db.B(r, "autorizasair"), "Sim", "Não"))
                    For Each o In {Tuple.Create(input.MostraAutorizacaoSaida_Acompanhado, "Acompanhado"), Tuple.Create(input.MostraAutorizacaoSaida_Furos, "Nos tempos sem aulas"),
                                   Tuple.Create(input.MostraAutorizacaoSaida_HoraAlmoco, "À hora de almoço"), Tuple.Create(input.MostraAutorizacaoSaida_Intervalos, "Nos intervalos"),
                                   Tuple.Create(input.MostraAutorizacaoSaida_Livre, "Livremente"), Tuple.Create(input.MostraAutorizacaoSaida_UltimoTempo, "Depois do último tempo")}
                        If o.Item1 Then add("Saída: " & o.Item2, "Sim [ ]  Não [ ]")
                    Next
                End If
                ' The fk_ee > 0 check skips the consent query for enrolments without a guardian,
                ' since fk_ee is coalesced to 0 in the SQL. Each consent code becomes its own
                ' "Consentimento" row, in order of tipo.
                If input.MostraConsentimentos AndAlso Db.I(r, "fk_ee") > 0 Then
                    For Each c As DataRow In QA("SELECT coalesce(codigoconsentimento, '') AS codigo FROM consentimento WHERE fk_encarregadoeducacao = @e ORDER BY tipo", "e", Db.I(r, "fk_ee")).Rows
                        add("Consentimento", Db.Str(c, "codigo"))
                    Next
                End If
                ' Used by EB017M. An anoLetivo of 0 disables the year filter (@a = 0), so answers
                ' from every year of the enrolment appear. When comRespostas is false, each
                ' question is printed with an empty value to be filled in on paper.
                If questionarios Then
                    For Each q As DataRow In QA("SELECT coalesce(pergunta, '') AS pergunta, coalesce(resposta, '') AS resposta FROM questionariomatricula WHERE fk_matricula = @m AND (@a = 0 OR anolectivo = @a) ORDER BY ordem",
                                                  "m", Db.I(r, "pk_matricula"), "a", anoLetivo).Rows
                        add(Db.Str(q, "pergunta"), If(comRespostas, Db.Str(q, "resposta"), ""))
                    Next
                End If
                ' These two rows close every section, after all the optional blocks.
                If input.Comentario <> "" Then add("Observações", input.Comentario)
                If input.TextoRodape <> "" Then add(If(input.TituloTextoRodape <> "", input.TituloTextoRodape, "Nota"), input.TextoRodape)
            Next
            ' The whole long table is handed over at once under the name "Boletim". The
            ' per-student grouping comes only from the Aluno column.
            RelatorioTelerik.Tabela(rpt, "Boletim", linhas)
            ' The log gets the students of every printed section, along with the categories of
            ' personal data the form shows.
            RelatorioTelerik.Regista(ip, modulo, vista, ent, alunos, {"Identificação", "Data de nascimento", "Morada", "Contactos", "Encarregado de educação"})
            Return RelatorioTelerik.Exporta(rpt, input.ContentType)
        End Function

        ''' <summary>
        ''' Returns "Sim" when the enrolment has at least one enrolment line whose subject short
        ''' name starts with the abbreviation, and "Não" otherwise. Both sides are upper-cased, so
        ''' the prefix match ignores case. For "EMR" the pattern is "EMR%", which matches both "EMR"
        ''' and "EMRC". Any % or _ inside abreviatura would act as a LIKE wildcard.
        ''' </summary>
        Friend Function TemDisciplina(pkMatricula As Integer, abreviatura As String) As String
            Return If(Db.Int("SELECT count(*) FROM linhamatricula lm JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular " &
                             "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                             "WHERE lm.fk_matricula = @m AND upper(d.nomereduzido) LIKE @a", "m", pkMatricula, "a", abreviatura.ToUpperInvariant() & "%") > 0, "Sim", "Não")
        End Function

    End Module

    ''' <summary>Enrolment form (EB007).</summary>
    Partial Public Class EB007
        Partial Public Class Input
            Inherits InputBoletimMatricula
            Public Property MudarEscola As Boolean
            Public Property MostraAEC As Boolean
        End Class

        ''' <summary>
        ''' Prints with Imprime's defaults: no questionnaire and no articulated-teaching row.
        ''' </summary>
        Public Function Print(input As Input, ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade) As Byte()
            Return BoletimMatricula.Imprime(input, ip, modulo, vista, entUtilizador)
        End Function
    End Class

    ''' <summary>Enrolment renewal form (EB017).</summary>
    Partial Public Class EB017
        Partial Public Class Input
            Inherits InputBoletimMatricula
            Public Property MudancaEscola As Boolean
        End Class

        ''' <summary>
        ''' Same call as EB007. Only BoletimNoTitulo and the other shared options tell the two forms
        ''' apart.
        ''' </summary>
        Public Function Print(input As Input, ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade) As Byte()
            Return BoletimMatricula.Imprime(input, ip, modulo, vista, entUtilizador)
        End Function
    End Class

    ''' <summary>Enrolment renewal form of the 9th year, the CEF and the vocational courses of the 3rd cycle (EB100), with the articulated teaching when asked.</summary>
    Partial Public Class EB100
        Partial Public Class Input
            Inherits InputBoletimMatricula
            ''' <summary>
            ''' Forwarded as Imprime's ensinoArticulado, which adds a Sim/Não row from the
            ''' enrolment's ensinoarticulado flag.
            ''' </summary>
            Public Property MostraEnsinoArticulado As Boolean
        End Class

        Public Function Print(input As Input, ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade) As Byte()
            Return BoletimMatricula.Imprime(input, ip, modulo, vista, entUtilizador, ensinoArticulado:=input.MostraEnsinoArticulado)
        End Function
    End Class

    ''' <summary>Enrolment renewal form with the enrolment questionnaire (EB017M).</summary>
    Partial Public Class EB017M
        Partial Public Class Input
            Inherits InputBoletimMatricula
            Public Property MudancaEscola As Boolean
            ''' <summary>
            ''' Filters the questionnaire answers by year. A value of 0 prints the answers of every
            ''' year.
            ''' </summary>
            Public Property AnoLetivo As Integer
            ''' <summary>
            ''' When true, the answers are left blank even if ComRespostasPreenchidas is set.
            ''' </summary>
            Public Property ImpressaoSemDados As Boolean
            Public Property ComRespostasPreenchidas As Boolean
            Public Property QuestionariosPaginaSeguinte As Boolean
        End Class

        Public Function Print(input As Input, ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade) As Byte()
            ' Turns the questionnaire on. Answers are filled in only when ComRespostasPreenchidas
            ' is true and ImpressaoSemDados is false; otherwise only the questions print.
            Return BoletimMatricula.Imprime(input, ip, modulo, vista, entUtilizador, True, input.AnoLetivo, input.ComRespostasPreenchidas AndAlso Not input.ImpressaoSemDados)
        End Function
    End Class

    ''' <summary>Biographical record of students (EB012): their grades of the year per term and the absences.</summary>
    Partial Public Class EB012

        Partial Public Class Input
            ''' <summary>
            ''' The school year whose enrolments are read (matched to turma.anolectivo). It is
            ''' printed as AnoLetivo/AnoLetivo+1.
            ''' </summary>
            Public Property AnoLetivo As Integer
            Public Property ComAcoesDisciplinares As Boolean
            Public Property ContentType As InovarMais.Core.Shared.DownloadContentType
            ''' <summary>
            ''' Drops a subject row whose three term cells are all "--" and whose absence totals add
            ''' to 0.
            ''' </summary>
            Public Property EsconderRegistosVazios As Boolean
            Public Property IdRelatorio As String = ""
            ''' <summary>
            ''' Passed on to ImprimirMapa014 for every enrolment.
            ''' </summary>
            Public Property IsAzores As Boolean
            ''' <summary>
            ''' Nothing or empty means no level filter.
            ''' </summary>
            Public Property NiveisEnsino As List(Of NivelEnsino)
            ''' <summary>
            ''' The last term shown. Term 2 is shown only when this is 2 or more, and term 3 only
            ''' when it is 3 or more; hidden terms print "--".
            ''' </summary>
            Public Property Periodo As Integer
            Public Property PriCicloPDAsPorDisciplina As Boolean
            Public Property PriCicloSeparado As Boolean
            ''' <summary>
            ''' Label of the signature field. An empty value gives "Assinatura".
            ''' </summary>
            Public Property TipoChefeServicosAdministrativos As String = ""
            Public Property TodasDisciplinasDoAluno As Boolean
            Public Property NiveisEnsinoPossiveis As List(Of NivelEnsino)
            Public Property Landscape As Boolean
        End Class

        ''' <summary>
        ''' The records of the students (ids of students) enrolled in the school year, at the
        ''' levels chosen: Aluno, Turma, Disciplina and the grades of the terms up to the one
        ''' chosen, with the year's absences; Nothing when no student has records.
        ''' </summary>
        ''' <summary>The record of the students (see PrintSeTemRegistos), without a signature; with only its header when no student has records.</summary>
        Public Function Print(idsAlunos As List(Of Integer), input As Input) As Telerik.Reporting.Report
            ' Tries the full record with an empty signature. When that yields Nothing because no
            ' student has rows, it builds a report carrying only the title and the school year
            ' instead.
            Dim rpt = PrintSeTemRegistos(idsAlunos, input, "")
            If rpt IsNot Nothing Then Return rpt
            rpt = RelatorioTelerik.Novo(input.IdRelatorio, "Registo Biográfico")
            RelatorioTelerik.Campo(rpt, "Ano letivo", input.AnoLetivo & "/" & (input.AnoLetivo + 1))
            Return rpt
        End Function

        Public Function PrintSeTemRegistos(idsAlunos As List(Of Integer), input As Input, assinatura As String) As Telerik.Reporting.Report
            ' The enum values are sent as integers so the SQL can compare them with the
            ' nivelensino keys.
            Dim niveis = If(input.NiveisEnsino, New List(Of NivelEnsino)).Select(Function(n) CInt(n)).ToArray()
            ' Level resolution takes the enrolment's own level first, then the class's, then the
            ' school year's. An empty level array makes cardinality(@n) = 0 and keeps every
            ' enrolment. A student can yield several rows here when enrolled in more than one
            ' class of the year.
            Dim mats = QA("SELECT m.pk_matricula, m.fk_turma, coalesce(i.nome, '') AS nome, trim(coalesce(a.designacao, '') || ' ' || coalesce(t.designacao, '')) AS turma " &
                            "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) " &
                            "LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE m.fk_aluno = ANY(@al) AND t.anolectivo = @y " &
                            "AND (cardinality(@n) = 0 OR coalesce(m.fk_nivel, t.fk_nivelensino, a.fk_nivelensino) = ANY(@n)) ORDER BY i.nome",
                            "al", If(idsAlunos, New List(Of Integer)).ToArray(), "y", input.AnoLetivo, "n", niveis)
            ' The three term columns are text because the grade cells may hold "--" as well as
            ' grades.
            Dim dt As New DataTable("EB012")
            For Each c In {"Aluno", "Turma", "Disciplina", "Periodo1", "Periodo2", "Periodo3"}
                dt.Columns.Add(c, GetType(String))
            Next
            dt.Columns.Add("FaltasJustificadas", GetType(Integer)) : dt.Columns.Add("FaltasInjustificadas", GetType(Integer))
            Dim svc As New ImpressoesService
            For Each m As DataRow In mats.Rows
                ' One call per enrolment, with Date.MinValue to Date.MaxValue as the range. The
                ' loop below reads the Disciplina, term grade and Faltas columns of each returned
                ' row.
                Dim notas = svc.ImprimirMapa014(Db.I(m, "pk_matricula"), Db.I(m, "fk_turma"), input.AnoLetivo, Date.MinValue, Date.MaxValue, Nothing, input.IsAzores, False)
                For Each n As DataRow In notas.Rows
                    ' With Periodo = 2 this gives {grade1, grade2, "--"}. With Periodo = 1 the
                    ' second and third cells are forced to "--" whatever the stored grades are.
                    Dim p = {CStr(n("Nota_PrimeiroPeriodo")), If(input.Periodo >= 2, CStr(n("Nota_SegundoPeriodo")), "--"), If(input.Periodo >= 3, CStr(n("Nota_TerceiroPeriodo")), "--")}
                    ' A row is hidden only when the shown cells are all "--" and the absences sum
                    ' to 0. A subject with absences but no grades is still printed.
                    If input.EsconderRegistosVazios AndAlso p.All(Function(x) x = "--") AndAlso CInt(n("FaltasJustificadas")) + CInt(n("FaltasInjustificadas")) = 0 Then Continue For
                    dt.Rows.Add(Db.Str(m, "nome"), Db.Str(m, "turma"), n("Disciplina"), p(0), p(1), p(2), n("FaltasJustificadas"), n("FaltasInjustificadas"))
                Next
            Next
            ' Returning Nothing instead of an empty report lets callers such as Print tell "no
            ' records" apart and build their own header-only report.
            If dt.Rows.Count = 0 Then Return Nothing
            Dim rpt = RelatorioTelerik.Novo(input.IdRelatorio, "Registo Biográfico")
            RelatorioTelerik.Campo(rpt, "Ano letivo", input.AnoLetivo & "/" & (input.AnoLetivo + 1))
            ' When TipoChefeServicosAdministrativos is empty the field is labelled "Assinatura",
            ' and it holds whatever text the caller passed as assinatura.
            RelatorioTelerik.Campo(rpt, If(input.TipoChefeServicosAdministrativos <> "", input.TipoChefeServicosAdministrativos, "Assinatura"), assinatura)
            RelatorioTelerik.Tabela(rpt, "Registos", dt)
            Return rpt
        End Function

    End Class

    ''' <summary>Letter to the guardian about a student's absences (EB028).</summary>
    Partial Public Class EB028

        ''' <summary>The kinds of absence the last listing loaded: code and description.</summary>
        Public Property FaltasCarregadas As New Dictionary(Of String, String)

        ''' <summary>
        ''' The student's absences between two dates of the kinds given (tipofaltaaluno keys):
        ''' Data, Disciplina, Tipo (code), Descricao, Tempos, Justificada, Recuperada.
        ''' </summary>
        Public Function Listar(pkMatricula As Integer, dataInicio As Date, dataTermo As Date, pkTurma As Integer, tipos As IEnumerable(Of Integer)) As DataTable
            ' The list of kinds is deduplicated, and Nothing becomes an empty array. Empty
            ' disables the kind filter in the absence query, while the kind lookup below then
            ' finds no rows.
            Dim lt = If(tipos, New List(Of Integer)).Distinct().ToArray()
            ' Dates are compared by day, inclusive at both ends. Tipo takes the kind's code, then
            ' the free-text f.tipo, and Tempos defaults to 1 lesson. Rows are ordered by date,
            ' then by the second column (Disciplina).
            Dim dt = QA("SELECT f.data AS ""Data"", coalesce(d.nomeextenso, '') AS ""Disciplina"", coalesce(tf.codigo, f.tipo, '') AS ""Tipo"", coalesce(tf.descricao, '') AS ""Descricao"", " &
                          "coalesce(f.tempos, 1) AS ""Tempos"", coalesce(f.justificada, false) AS ""Justificada"", coalesce(f.recuperada, false) AS ""Recuperada"" " &
                          "FROM faltaaluno f LEFT JOIN disciplina d ON d.pk_disciplina = f.fk_disciplina LEFT JOIN tipofaltaaluno tf ON tf.pk_tipofaltaaluno = f.fk_tipofalta " &
                          "WHERE f.fk_matricula = @m AND f.data >= @i AND f.data <= @f AND (cardinality(@tp) = 0 OR f.fk_tipofalta = ANY(@tp)) ORDER BY f.data, 2",
                          "m", pkMatricula, "i", dataInicio.Date, "f", dataTermo.Date, "tp", lt)
            ' Replaced on every call, so FaltasCarregadas describes only the kinds asked for in
            ' the latest Listar. Read it after Listar, not before.
            FaltasCarregadas = New Dictionary(Of String, String)
            For Each r As DataRow In QA("SELECT codigo, descricao FROM tipofaltaaluno WHERE pk_tipofaltaaluno = ANY(@tp) ORDER BY pk_tipofaltaaluno", "tp", lt).Rows
                ' Keyed by code, so two kinds sharing a code leave the description of the later
                ' key.
                FaltasCarregadas(Db.Str(r, "codigo")) = Db.Str(r, "descricao")
            Next
            Return dt
        End Function

    End Class

    ''' <summary>Letter to the guardian about the days of absence (EB028d).</summary>
    Partial Public Class EB028D

        Partial Public Class Falta
            ''' <summary>
            ''' One day of absence. Disciplinas and Tipo are comma-joined lists of the distinct
            ''' values of that day.
            ''' </summary>
            Public Property Data As Date
            Public Property Disciplinas As String = ""
            Public Property Tipo As String = ""
        End Class

        Partial Public Class Result
            Public Property IdMatricula As Integer
            Public Property AlunoNome As String = ""
            Public Property AlunoProcesso As Integer
            Public Property AnoTurma As String = ""
            Public Property Turma As String = ""
            Public Property DT_Nome As String = ""
            Public Property DT_AtendimentoDia As String = ""
            Public Property DT_AtendimentoHora As String = ""
            Public Property EncEduNome As String = ""
            Public Property EncEduMorada As String = ""
            Public Property EncEduCodPostal As String = ""
            Public Property EncEduLocalidade As String = ""
            ''' <summary>
            ''' The same text in every Result: every absence kind as "code - description", separated
            ''' by "; ".
            ''' </summary>
            Public Property Legenda As String = ""
            ''' <summary>
            ''' Twice the number of timetable rows of the class.
            ''' </summary>
            Public Property MaximoFaltas As Integer
            ''' <summary>
            ''' The number of distinct days with absences in the range, equal to Faltas.Count.
            ''' </summary>
            Public Property TotalDiasFaltas As Integer
            Public Property Faltas As New List(Of Falta)
        End Class

        ''' <summary>
        ''' For each enrolment of the class given (all when none) with absences between two
        ''' dates: the student, class director, guardian and the days of absence (subjects
        ''' and kinds of each day); the maximum is twice the weekly lessons of the class
        ''' (dias: distinct days of absence). Logged as a consultation of the guardians' data.
        ''' </summary>
        Public Shared Function GetDados(idTurma As Integer, idsMatriculas As IEnumerable(Of Integer), inicio As Date, fim As Date, ip As String, modulo As String, vista As String,
                                        entUtilizador As RGPD_LOG_Entidade) As List(Of Result)
            ' Nothing or an empty list means every enrolment of idTurma.
            Dim ids = If(idsMatriculas, New List(Of Integer)).ToArray()
            ' The diaatendimento numbers 2 to 6 map to Monday to Friday names, and anything else
            ' gives an empty day. The postal code joins cp4 and cp3 with '-'. In PostgreSQL a null
            ' part makes the whole concatenation null, so the coalesce then gives an empty string.
            Dim cab = QA("SELECT m.pk_matricula, m.fk_aluno, coalesce(i.nome, '') AS nome, coalesce(i.numeroprocesso, 0) AS processo, coalesce(a.designacao, '') AS ano, coalesce(t.designacao, '') AS turma, " &
                           "coalesce(p.nome, '') AS dt, CASE t.diaatendimento WHEN 2 THEN 'Segunda-feira' WHEN 3 THEN 'Terça-feira' WHEN 4 THEN 'Quarta-feira' WHEN 5 THEN 'Quinta-feira' " &
                           "WHEN 6 THEN 'Sexta-feira' ELSE '' END AS dia, coalesce(t.horaatendimento, '') AS hora, coalesce(e.nome, '') AS ee, coalesce(e.residencia, '') AS morada, " &
                           "coalesce(cp.cp4 || '-' || cp.cp3, '') AS codpostal, coalesce(cp.localidade, '') AS localidade, e.pk_encarregadoeducacao " &
                           "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                           "LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) LEFT JOIN professor p ON p.pk_professor = t.fk_professordirectorturma " &
                           "LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao LEFT JOIN codigopostal cp ON cp.pk_codigopostal = e.fk_codigopostal " &
                           "WHERE m.fk_turma = @t AND (cardinality(@ids) = 0 OR m.pk_matricula = ANY(@ids)) ORDER BY m.numeroordemturma, i.nome", "t", idTurma, "ids", ids)
            Dim faltas = QA("SELECT f.fk_matricula, f.data, string_agg(DISTINCT coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, ''), ', ') AS disciplinas, " &
                              "string_agg(DISTINCT coalesce(tf.codigo, f.tipo, CASE WHEN f.justificada THEN 'J' ELSE 'I' END), ', ') AS tipo " &
                              "FROM faltaaluno f JOIN matricula m ON m.pk_matricula = f.fk_matricula LEFT JOIN disciplina d ON d.pk_disciplina = f.fk_disciplina " &
                              "LEFT JOIN tipofaltaaluno tf ON tf.pk_tipofaltaaluno = f.fk_tipofalta WHERE m.fk_turma = @t AND f.data >= @i AND f.data <= @f GROUP BY 1, 2 ORDER BY 1, 2",
                              "t", idTurma, "i", inicio.Date, "f", fim.Date)
            ' The maximum number of absences is derived from the number of timetable rows. With 25
            ' rows for the class, every Result gets a MaximoFaltas of 50.
            Dim tempos = Db.Int("SELECT count(*) FROM horario WHERE fk_turma = @t", "t", idTurma)
            Dim legenda = String.Join("; ", QA("SELECT codigo, descricao FROM tipofaltaaluno ORDER BY pk_tipofaltaaluno").Rows.Cast(Of DataRow)().Select(Function(x) Db.Str(x, "codigo") & " - " & Db.Str(x, "descricao")))
            Dim res As New List(Of Result)
            Dim ees As New List(Of Integer)
            For Each c As DataRow In cab.Rows
                Dim mat = Db.I(c, "pk_matricula")
                ' A linear filter of the class's absence days per enrolment. Enrolments with no
                ' days in the range get no letter and add no guardian to the log.
                Dim dias = faltas.Rows.Cast(Of DataRow)().Where(Function(x) Db.I(x, "fk_matricula") = mat).ToList()
                If dias.Count = 0 Then Continue For
                ' Guardians are gathered only for the letters actually produced. A missing
                ' guardian (null key) gives 0 and is skipped.
                If Db.I(c, "pk_encarregadoeducacao") > 0 Then ees.Add(Db.I(c, "pk_encarregadoeducacao"))
                res.Add(New Result With {.IdMatricula = mat, .AlunoNome = Db.Str(c, "nome"), .AlunoProcesso = Db.I(c, "processo"), .AnoTurma = Db.Str(c, "ano"), .Turma = Db.Str(c, "turma"),
                        .DT_Nome = Db.Str(c, "dt"), .DT_AtendimentoDia = Db.Str(c, "dia"), .DT_AtendimentoHora = Db.Str(c, "hora"), .EncEduNome = Db.Str(c, "ee"),
                        .EncEduMorada = Db.Str(c, "morada"), .EncEduCodPostal = Db.Str(c, "codpostal"), .EncEduLocalidade = Db.Str(c, "localidade"), .Legenda = legenda,
                        .MaximoFaltas = tempos * 2, .TotalDiasFaltas = dias.Count,
                        .Faltas = dias.Select(Function(x) New Falta With {.Data = Db.D(x, "data"), .Disciplinas = Db.Str(x, "disciplinas"), .Tipo = Db.Str(x, "tipo")}).ToList()})
            Next
            If ees.Count > 0 Then
                ' The log lists each guardian once and is written only when at least one letter
                ' has a guardian.
                RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(ip, modulo, vista, entUtilizador, RGPD_Helper.GetEntidadesFromEncEdus(ees.Distinct().ToList()), New List(Of String) From {"Nome", "Morada"}))
            End If
            Return res
        End Function

    End Class

    ''' <summary>Options shared by the summaries' records (EB032, EB033, EB034).</summary>
    Partial Public Class InputSumarios
        Partial Public Class Configs
            ''' <summary>
            ''' When true, Hora shows "horainicio - horatermo"; otherwise it shows the number of
            ''' lesson times (tempos, default 1).
            ''' </summary>
            Public Property ShowIntervalClock As Boolean
            ''' <summary>
            ''' When true, the Faltas column lists the absent students' process numbers; otherwise
            ''' it lists their class order numbers.
            ''' </summary>
            Public Property ShowProcess As Boolean
        End Class

        ''' <summary>
        ''' Begin and Finish are compared by day, and both days are included.
        ''' </summary>
        Public Property Begin As Date
        Public Property Finish As Date
        Public Property ContentType As InovarMais.Core.Shared.DownloadContentType
        Public Property Id As String = ""
        Public Property SchoolYear As String = ""
        Public Property Config As New Configs
        ''' <summary>
        ''' Read by EB032 only. EB033 and EB034 take the same choice from their construtor instead.
        ''' </summary>
        Public Property MostraDataImpressao As Boolean
    End Class

    ''' <summary>The lessons summarised (sumarioturma) with their absent students.</summary>
    Friend Module SumariosTurma
        ''' <summary>
        ''' turmas must not be Nothing, since its ToArray runs without a check; EB033 and EB034 pass
        ''' an empty list instead. An idProfessor of 0 and an empty or missing disciplinas list
        ''' disable those filters. Faltas joins, with ", ", the absent students of the same class,
        ''' subject and date, and is empty when there are none. The match is by date, not lesson
        ''' time, so two lessons of one subject on the same day show the same list. Rows are ordered
        ''' by class text, subject, date and start time.
        ''' </summary>
        Friend Function Sumarios(turmas As IEnumerable(Of Integer), idProfessor As Integer, disciplinas As IEnumerable(Of Integer), inicio As Date, fim As Date, comHoras As Boolean, comProcesso As Boolean) As DataTable
            Dim ld = If(disciplinas, New List(Of Integer)).ToArray()
            Return QA("SELECT trim(coalesce(a.nomeabreviadoparaturma, a.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", s.data AS ""Data"", " &
                        "coalesce(d.nomeextenso, '') AS ""Disciplina"", coalesce(p.nome, '') AS ""Professor"", coalesce(s.numero, 0) AS ""Numero"", " &
                        "CASE WHEN @h THEN coalesce(s.horainicio, '') || ' - ' || coalesce(s.horatermo, '') ELSE coalesce(s.tempos, 1)::text END AS ""Hora"", coalesce(s.sumario, '') AS ""Sumario"", " &
                        "coalesce((SELECT string_agg(CASE WHEN @np THEN coalesce(i.numeroprocesso, 0) ELSE coalesce(m.numeroordemturma, 0) END::text, ', ') FROM faltaaluno f " &
                        "JOIN matricula m ON m.pk_matricula = f.fk_matricula LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                        "WHERE m.fk_turma = s.fk_turma AND f.fk_disciplina = s.fk_disciplina AND f.data = s.data), '') AS ""Faltas"" " &
                        "FROM sumarioturma s JOIN turma t ON t.pk_turma = s.fk_turma LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
                        "LEFT JOIN disciplina d ON d.pk_disciplina = s.fk_disciplina LEFT JOIN professor p ON p.pk_professor = s.fk_professor " &
                        "WHERE s.fk_turma = ANY(@t) AND (@p = 0 OR s.fk_professor = @p) AND (cardinality(@d) = 0 OR s.fk_disciplina = ANY(@d)) AND s.data >= @i AND s.data <= @f " &
                        "ORDER BY 1, 3, s.data, s.horainicio", "t", turmas.ToArray(), "p", idProfessor, "d", ld, "i", inicio.Date, "f", fim.Date, "h", comHoras, "np", comProcesso)
        End Function
    End Module

    ''' <summary>Record of the summaries of a class (EB032).</summary>
    Partial Public Class EB032
        Partial Public Class Input
            Inherits InputSumarios
            Public Property ClassId As Integer
            Public Property Disciplines As IEnumerable(Of Integer)
        End Class

        ''' <summary>
        ''' Fills a typed report for a single class: the identifier, the school year, the class name
        ''' with its year, the optional print date, and the summaries table.
        ''' </summary>
        Public Function Listar(input As Input) As Global.Relatorios.Alunos.EB032
            Dim r As New Global.Relatorios.Alunos.EB032()
            RelatorioTelerik.Campo(r, "IDRelatorio", input.Id)
            RelatorioTelerik.Campo(r, "Ano letivo", input.SchoolYear)
            RelatorioTelerik.Campo(r, "Turma", New TurmaService().DaNomeTurmaComAno(input.ClassId, True))
            If input.MostraDataImpressao Then RelatorioTelerik.Campo(r, "Data", Date.Today.ToString("dd-MM-yyyy"))
            ' A single-element array limits the summaries to this class, and a professor of 0
            ' includes every teacher.
            RelatorioTelerik.Tabela(r, "Sumarios", SumariosTurma.Sumarios({input.ClassId}, 0, input.Disciplines, input.Begin, input.Finish, input.Config.ShowIntervalClock, input.Config.ShowProcess))
            Return r
        End Function
    End Class

    ''' <summary>Record of the summaries of a teacher in his classes (EB033).</summary>
    Partial Public Class EB033
        Partial Public Class Input
            Inherits InputSumarios
            Public Property ClassesId As List(Of Integer)
            Public Property ProfId As Integer
        End Class

        ''' <summary>
        ''' The teacher's summaries over the given classes. With ClassesId missing or empty, ANY
        ''' over an empty array matches nothing, so the table is empty.
        ''' </summary>
        Public Function Listar(input As Input, construtor As Global.Relatorios.Alunos.EB033.Construtor) As Telerik.Reporting.Report
            Dim r = RelatorioTelerik.Novo(construtor.IDRelatorio, "Registo de Sumários")
            RelatorioTelerik.Campo(r, "Ano letivo", input.SchoolYear)
            ' The If turns a missing teacher name into an empty field.
            RelatorioTelerik.Campo(r, "Professor", CStr(If(Db.S("SELECT nome FROM professor WHERE pk_professor = @p", "p", input.ProfId), "")))
            If construtor.MostraDataImpressao Then RelatorioTelerik.Campo(r, "Data", Date.Today.ToString("dd-MM-yyyy"))
            ' Nothing as the subject list includes every subject.
            RelatorioTelerik.Tabela(r, "Sumarios", SumariosTurma.Sumarios(If(input.ClassesId, New List(Of Integer)), input.ProfId, Nothing, input.Begin, input.Finish, input.Config.ShowIntervalClock, input.Config.ShowProcess))
            Return r
        End Function
    End Class

    ''' <summary>Record of the summaries of several classes (EB034).</summary>
    Partial Public Class EB034
        Partial Public Class Input
            Inherits InputSumarios
            Public Property ClassesId As List(Of Integer)
        End Class

        ''' <summary>
        ''' Every teacher and every subject of the given classes, with the school name taken from
        ''' the construtor.
        ''' </summary>
        Public Function Listar(input As Input, construtor As Global.Relatorios.Alunos.EB034.Construtor) As Telerik.Reporting.Report
            Dim r = RelatorioTelerik.Novo(construtor.IDRelatorio, "Registo de Sumários")
            RelatorioTelerik.Campo(r, "Escola", construtor.Escola)
            RelatorioTelerik.Campo(r, "Ano letivo", input.SchoolYear)
            If construtor.MostraDataImpressao Then RelatorioTelerik.Campo(r, "Data", Date.Today.ToString("dd-MM-yyyy"))
            RelatorioTelerik.Tabela(r, "Sumarios", SumariosTurma.Sumarios(If(input.ClassesId, New List(Of Integer)), 0, Nothing, input.Begin, input.Finish, input.Config.ShowIntervalClock, input.Config.ShowProcess))
            Return r
        End Function
    End Class

    ''' <summary>Record of a student's absences with the totals by kind (EB035).</summary>
    Partial Public Class EB035

        ''' <summary>
        ''' The absences of the student (in the class) in the school year: Periodo, Data,
        ''' Disciplina, Hora (when possuiHorario, from the lesson's summary), Tipo, Tempos,
        ''' then one row per kind with its total (Data empty, Disciplina "Total").
        ''' </summary>
        Public Function Listar(idAluno As Integer, idTurma As Integer, listaDatasPeriodos As List(Of Date), possuiHorario As Boolean) As DataTable
            ' Fills Periodo on each detail row first. Only then does ComTotais append the totals,
            ' so the total rows keep an empty Periodo.
            Dim dt = Faltas(idAluno, idTurma, possuiHorario)
            For Each r As DataRow In dt.Rows
                Dim d = CDate(r("Data"))
                ' The loop does not stop at the first match. If term ranges overlap, the highest
                ' matching term wins, and a date outside all three leaves p at 0 and an empty
                ' cell. A match prints as, for example, "2.º Período".
                Dim p = 0
                For n = 1 To 3
                    Dim lim = Helper.BuildDatasPeriodos(n, listaDatasPeriodos, True)
                    If d >= lim.DataInicioPeriodo.Date AndAlso d <= lim.DataTermo.Date Then p = n
                Next
                r("Periodo") = If(p = 0, "", p & ".º Período")
            Next
            Return ComTotais(dt)
        End Function

        ''' <summary>As Listar, by the evaluation moments (semesters) of the class's year.</summary>
        Public Function ListarSemestres(idAluno As Integer, idTurma As Integer, possuiHorario As Boolean) As DataTable
            Dim dt = Faltas(idAluno, idTurma, possuiHorario)
            ' Only the organisation marked disponivel for the class's school year is used, and
            ' interim periods are excluded. Ordering by inicio lets the lookup below take the last
            ' moment that has started.
            Dim momentos = QA("SELECT coalesce(op.designacao, '') AS designacao, op.inicio, op.fim FROM turma t JOIN organizacao o ON o.anoletivo = t.anolectivo AND o.disponivel " &
                                "JOIN organizacaoperiodo op ON op.fk_organizacao = o.pk_organizacao AND NOT op.intercalar WHERE t.pk_turma = @t ORDER BY op.inicio", "t", idTurma)
            For Each r As DataRow In dt.Rows
                Dim d = CDate(r("Data"))
                ' Each absence takes the latest moment starting on or before its date. The end
                ' date is not checked, so a date after the last moment still gets that moment's
                ' name, and a date before the first gets an empty name.
                Dim m = momentos.Rows.Cast(Of DataRow)().LastOrDefault(Function(x) Db.D(x, "inicio").Date <= d)
                r("Periodo") = If(m Is Nothing, "", Db.Str(m, "designacao"))
            Next
            Return ComTotais(dt)
        End Function

        ''' <summary>
        ''' Every absence of the student in this class, whatever the date. The class itself belongs
        ''' to one school year.
        ''' </summary>
        Private Function Faltas(idAluno As Integer, idTurma As Integer, possuiHorario As Boolean) As DataTable
            ' Periodo is selected as an empty varchar only so the column exists for the callers to
            ' fill in. Hora spans the earliest start to the latest end of that day's summaries of
            ' the subject, and only when @h is true. Tipo is the kind's description, or
            ' Justificada/Injustificada.
            Dim dt = QA("SELECT ''::varchar AS ""Periodo"", f.data AS ""Data"", coalesce(d.nomeextenso, '') AS ""Disciplina"", " &
                          "CASE WHEN @h THEN coalesce((SELECT min(s.horainicio) || ' - ' || max(s.horatermo) FROM sumarioturma s WHERE s.fk_turma = m.fk_turma AND s.fk_disciplina = f.fk_disciplina AND s.data = f.data), '') ELSE '' END AS ""Hora"", " &
                          "coalesce(tf.descricao, CASE WHEN f.justificada THEN 'Justificada' ELSE 'Injustificada' END) AS ""Tipo"", coalesce(f.tempos, 1) AS ""Tempos"" " &
                          "FROM faltaaluno f JOIN matricula m ON m.pk_matricula = f.fk_matricula LEFT JOIN disciplina d ON d.pk_disciplina = f.fk_disciplina " &
                          "LEFT JOIN tipofaltaaluno tf ON tf.pk_tipofaltaaluno = f.fk_tipofalta WHERE m.fk_aluno = @a AND m.fk_turma = @t ORDER BY f.data, 3",
                          "a", idAluno, "t", idTurma, "h", possuiHorario)
            ' Cleared because both callers write Periodo into the rows after this returns.
            dt.Columns("Periodo").ReadOnly = False
            Return dt
        End Function

        ''' <summary>
        ''' Appends one row per distinct Tipo text with the sum of its Tempos. Three Injustificada
        ''' rows of 1, 2 and 1 lesson give a total of 4. The groups are built with ToList before any
        ''' row is added, so adding rows to dt does not disturb the enumeration. An empty table gets
        ''' no total rows.
        ''' </summary>
        Private Function ComTotais(dt As DataTable) As DataTable
            For Each g In dt.Rows.Cast(Of DataRow)().GroupBy(Function(r) CStr(r("Tipo"))).ToList()
                Dim t = dt.NewRow()
                t("Periodo") = "" : t("Data") = DBNull.Value : t("Disciplina") = "Total" : t("Hora") = "" : t("Tipo") = g.Key : t("Tempos") = g.Sum(Function(r) CInt(r("Tempos")))
                dt.Rows.Add(t)
            Next
            Return dt
        End Function

    End Class

    ''' <summary>Absences of a class per subject between two dates (EB077).</summary>
    Partial Public Class EB077

        ''' <summary>
        ''' One row per student: Numero, Nome, then Disc_N (the subject's short name, the same
        ''' in every row, for the headings) and F_N (absences) for each subject of the class,
        ''' Total; FaltasApoio (absences to support lessons) and Outras (absences other than
        ''' justified/unjustified, e.g. material, punctuality) when asked.
        ''' </summary>
        Public Function Listar(pkTurma As Integer, numPautaTurmaProcesso As Boolean, dataInicio As Date, dataTermo As Date, ordenarAlfabeticamente As Boolean, periodo As Integer,
                               comFaltasApoio As Boolean, comFaltasAtividades As Boolean) As DataTable
            ' The subjects of the class's curricular offer, in matrix order and then by name.
            ' Their position n decides the Disc_n and F_n columns.
            Dim discs = QA("SELECT d.pk_disciplina, coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, '') AS nome FROM ofertacurricular oc " &
                             "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                             "WHERE oc.fk_turma = @t ORDER BY coalesce(mc.ordem, 0), 2", "t", pkTurma)
            ' Looked up below by PautaTurma.Chave of enrolment and subject. Items 0 and 1 of each
            ' value are added to give the subject's absences.
            Dim faltas = PautaTurma.Faltas(pkTurma, dataInicio, dataTermo)
            Dim dt As New DataTable("EB077")
            dt.Columns.Add("Numero", GetType(Integer)) : dt.Columns.Add("Nome", GetType(String))
            ' The schema depends on the class: there is one pair of columns per subject, so two
            ' classes can produce tables with different columns.
            For n = 1 To discs.Rows.Count
                dt.Columns.Add("Disc_" & n, GetType(String)) : dt.Columns.Add("F_" & n, GetType(Integer))
            Next
            dt.Columns.Add("Total", GetType(Integer))
            If comFaltasApoio Then dt.Columns.Add("FaltasApoio", GetType(Integer))
            If comFaltasAtividades Then dt.Columns.Add("Outras", GetType(Integer))
            ' The students of the class as at dataTermo, numbered by process or class number and
            ' ordered as asked.
            For Each a As DataRow In PautaTurma.Alunos(pkTurma, dataTermo, numPautaTurmaProcesso, ordenarAlfabeticamente).Rows
                Dim mat = Db.I(a, "pk_matricula")
                Dim r = dt.NewRow()
                r("Numero") = Db.I(a, "numero") : r("Nome") = Db.Str(a, "nome")
                Dim total = 0
                For n = 1 To discs.Rows.Count
                    Dim k = PautaTurma.Chave(mat, Db.I(discs.Rows(n - 1), "pk_disciplina"))
                    ' A missing key means no absences for that subject, which counts as 0.
                    Dim f = If(faltas.ContainsKey(k), faltas(k)(0) + faltas(k)(1), 0)
                    ' The subject name is repeated in every student row so the report can take its
                    ' headings from any row.
                    r("Disc_" & n) = Db.Str(discs.Rows(n - 1), "nome") : r("F_" & n) = f
                    total += f
                Next
                r("Total") = total
                ' Counts the support-lesson absences of the enrolment, one per row, whose support
                ' summary falls in the date range.
                If comFaltasApoio Then r("FaltasApoio") = Db.Int("SELECT count(*) FROM faltaapoio fa JOIN sumarioapoio s ON s.pk_sumarioapoio = fa.fk_sumarioapoio WHERE fa.fk_matricula = @m AND s.data >= @i AND s.data <= @f",
                                                                 "m", mat, "i", dataInicio.Date, "f", dataTermo.Date)
                ' Sums the lesson times of absences whose kind key is neither 1 nor 4. Absences
                ' with no kind (null fk_tipofalta) are left out too, because NOT IN with null is
                ' never true.
                If comFaltasAtividades Then r("Outras") = Db.Int("SELECT coalesce(sum(coalesce(tempos, 1)), 0)::int FROM faltaaluno WHERE fk_matricula = @m AND data >= @i AND data <= @f AND fk_tipofalta NOT IN (1, 4)",
                                                                 "m", mat, "i", dataInicio.Date, "f", dataTermo.Date)
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

    End Class

    ''' <summary>Map of the absences of a class in a term (EB079).</summary>
    Partial Public Class EB079

        ''' <summary>
        ''' The map in blocks of 20 subjects: per student Numero, Nome, Disc1..Disc20 (short
        ''' names, the same in every row, for the headings), J_n and I_n (justified and
        ''' unjustified; recovered absences in R_n when recuperadasOutraColuna, else left out
        ''' of I_n when comFaltasRecuperadas), totals, and Legenda.
        ''' </summary>
        Public Function GetReport(pkTurma As Integer, periodo As Integer, dataInicio As Date, dataTermo As Date, dataMax As Date, ordenarAlfabeticamente As Boolean, numPautaTurmaProcesso As Boolean,
                                  trancado As Boolean, faltasPorCurso As Boolean, idEscola As Integer, acores As Boolean, comFaltasRecuperadas As Boolean, recuperadasOutraColuna As Boolean,
                                  verificaRF As Boolean, formatoNome As FormatoNomeAluno) As List(Of DataTable)
            ' Always the first moment key of 0.
            Return Mapa(pkTurma, 0, dataInicio, dataTermo, dataMax, ordenarAlfabeticamente, numPautaTurmaProcesso, trancado, comFaltasRecuperadas, recuperadasOutraColuna, formatoNome)
        End Function

        ''' <summary>
        ''' Shared by both EB079 classes of this file, EB079I and their moment-based variants in
        ''' Semestres.Relatorios. It returns one table per block of up to 20 subjects of the class.
        ''' </summary>
        Friend Shared Function Mapa(pkTurma As Integer, idMomento As Integer, inicio As Date, termo As Date, dataMax As Date, alfabetica As Boolean, numProcesso As Boolean, trancado As Boolean,
                                    comRecuperadas As Boolean, recuperadasOutraColuna As Boolean, formatoNome As FormatoNomeAluno) As List(Of DataTable)
            Dim discs = QA("SELECT d.pk_disciplina, coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, '') AS nome FROM ofertacurricular oc " &
                             "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                             "WHERE oc.fk_turma = @t ORDER BY coalesce(mc.ordem, 0), 2", "t", pkTurma).Rows.Cast(Of DataRow)().ToList()
            ' Per enrolment and subject, the lesson times are split into three sums. j counts
            ' justified absences only; a null justificada falls to the ELSE branch and counts 0
            ' there. i counts unjustified absences not recovered, and r unjustified absences
            ' recovered, both treating null flags as false.
            Dim faltas = QA("SELECT f.fk_matricula, f.fk_disciplina, sum(CASE WHEN f.justificada THEN coalesce(f.tempos, 1) ELSE 0 END)::int AS j, " &
                              "sum(CASE WHEN NOT coalesce(f.justificada, false) AND NOT coalesce(f.recuperada, false) THEN coalesce(f.tempos, 1) ELSE 0 END)::int AS i, " &
                              "sum(CASE WHEN NOT coalesce(f.justificada, false) AND coalesce(f.recuperada, false) THEN coalesce(f.tempos, 1) ELSE 0 END)::int AS r " &
                              "FROM faltaaluno f JOIN matricula m ON m.pk_matricula = f.fk_matricula WHERE m.fk_turma = @t AND f.data >= @a AND f.data <= @b GROUP BY 1, 2",
                              "t", pkTurma, "a", inicio.Date, "b", termo.Date)
            ' Students and their situation are taken as at dataMax, which can differ from the
            ' range of the absences.
            Dim alunos = PautaTurma.Alunos(pkTurma, dataMax, numProcesso, alfabetica)
            Dim legenda = "J - Faltas Justificadas; I - Faltas Injustificadas" & If(recuperadasOutraColuna, "; R - Faltas Recuperadas", "")
            Dim res As New List(Of DataTable)
            ' Math.Max(0, (discs.Count - 1) \ 20) is the last block index. With 45 subjects, 44 \
            ' 20 = 2 gives three tables of 20, 20 and 5 subjects. With no subjects, -1 \ 20
            ' truncates to 0, so one table of students without subjects is still returned.
            For bloco = 0 To Math.Max(0, (discs.Count - 1) \ 20)
                Dim parte = discs.Skip(bloco * 20).Take(20).ToList()
                Dim dt As New DataTable("EB079")
                ' Each table has all 20 subject slots and the R_ columns whatever the options, so
                ' the layout is fixed.
                dt.Columns.Add("Numero", GetType(Integer)) : dt.Columns.Add("Nome", GetType(String)) : dt.Columns.Add("Situacao", GetType(String))
                For n = 1 To 20
                    dt.Columns.Add("Disc" & n, GetType(String)) : dt.Columns.Add("J_" & n, GetType(Integer)) : dt.Columns.Add("I_" & n, GetType(Integer)) : dt.Columns.Add("R_" & n, GetType(Integer))
                Next
                dt.Columns.Add("TotalJ", GetType(Integer)) : dt.Columns.Add("TotalI", GetType(Integer)) : dt.Columns.Add("TotalR", GetType(Integer)) : dt.Columns.Add("Legenda", GetType(String))
                For Each a As DataRow In alunos.Rows
                    Dim mat = Db.I(a, "pk_matricula")
                    Dim r = dt.NewRow()
                    r("Numero") = Db.I(a, "numero") : r("Nome") = PautaTurma.NomeAluno(Db.Str(a, "nome"), formatoNome)
                    ' Situacao is filled only for students PautaTurma.Saiu reports as gone by
                    ' dataMax, and shows "--" when trancado.
                    r("Situacao") = If(PautaTurma.Saiu(a, dataMax), If(trancado, "--", Db.Str(a, "situacao")), "")
                    Dim tj = 0, ti = 0, tr = 0
                    For n = 1 To 20
                        If n > parte.Count Then r("Disc" & n) = "" : Continue For
                        Dim disc = Db.I(parte(n - 1), "pk_disciplina")
                        r("Disc" & n) = Db.Str(parte(n - 1), "nome")
                        ' A linear search of the whole class's sums for each student and subject.
                        ' When nothing is found, all three counts are 0.
                        Dim f = faltas.Rows.Cast(Of DataRow)().FirstOrDefault(Function(x) Db.I(x, "fk_matricula") = mat AndAlso Db.I(x, "fk_disciplina") = disc)
                        Dim j = If(f Is Nothing, 0, Db.I(f, "j")), i = If(f Is Nothing, 0, Db.I(f, "i")), rc = If(f Is Nothing, 0, Db.I(f, "r"))
                        If Not comRecuperadas AndAlso Not recuperadasOutraColuna Then i += rc : rc = 0
                        r("J_" & n) = j : r("I_" & n) = i : r("R_" & n) = If(recuperadasOutraColuna, rc, 0)
                        tj += j : ti += i : tr += If(recuperadasOutraColuna, rc, 0)
                    Next
                    ' Totals cover only the subjects of this block, not the whole class.
                    r("TotalJ") = tj : r("TotalI") = ti : r("TotalR") = tr : r("Legenda") = legenda
                    dt.Rows.Add(r)
                Next
                res.Add(dt)
            Next
            Return res
        End Function

    End Class

    ''' <summary>Map of the absences of a class up to the interim evaluation (EB079I).</summary>
    Partial Public Class EB079I

        Public Function Listar(pkTurma As Integer, listaDatasIntercalares As List(Of Date), periodo As Integer, totalAulasFaltasPorPeriodo As Boolean, ordenarAlfabeticamente As Boolean,
                               numPautaTurmaProcesso As Boolean, trancado As Boolean, verificaRF As Boolean, formatoNome As FormatoNomeAluno) As DataTable
            ' The dates come from the interim date list for the term, giving the absence range and
            ' the date for the students' situation.
            Dim d = Helper.BuildDatasPeriodos(periodo, listaDatasIntercalares, totalAulasFaltasPorPeriodo)
            Return EB079.Mapa(pkTurma, 0, d.DataInicio, d.DataTermo, d.DataMaxSituacaoEF, ordenarAlfabeticamente, numPautaTurmaProcesso, trancado, False, False, formatoNome)(0)
        End Function

    End Class

    ''' <summary>The timetable of a teacher in a week (EB067 for teachers).</summary>
    Partial Public Class EB067_Professor

        ''' <summary>
        ''' One row per lesson time of the teacher's timetable (horario): Horas ("hh:mm -
        ''' hh:mm") and Disciplina_2feira .. Disciplina_Sabado (subject and class of each day).
        ''' </summary>
        Public Function Listar(idProfessor As Integer, dataInicio As Date, dataFim As Date, anoLectivo As Integer, sumariosPorHora As Boolean, anoCurricular123 As Boolean, novaVersao As Boolean) As DataTable
            ' isodow numbers Monday as 1 through Sunday as 7, and Grelha drops Sunday. The
            ' (t.anolectivo = @a OR t.pk_turma IS NULL) test keeps timetable rows without a class,
            ' which the LEFT JOIN leaves with a null year. Each cell text is the subject's short
            ' name, followed by the year abbreviation and the class designation.
            Return HorarioSemanal.Grelha(QA("SELECT extract(isodow from h.dia)::int AS dia, coalesce(h.horainicio, '') AS horainicio, coalesce(h.horatermo, '') AS horatermo, " &
                                         "trim(coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, '') || ' ' || coalesce(a.nomeabreviadoparaturma, '') || coalesce(t.designacao, '')) AS texto " &
                                         "FROM horario h LEFT JOIN disciplina d ON d.pk_disciplina = h.fk_disciplina LEFT JOIN turma t ON t.pk_turma = h.fk_turma " &
                                         "LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano WHERE h.fk_professor = @p AND (t.anolectivo = @a OR t.pk_turma IS NULL)",
                                         "p", idProfessor, "a", anoLectivo))
        End Function

    End Class

    ''' <summary>The grid of a weekly timetable.</summary>
    Friend Module HorarioSemanal
        ''' <summary>Rows (dia 1 = Monday .. 6 = Saturday, horainicio, horatermo, texto) to one row per time with the text of each week day.</summary>
        Friend Function Grelha(aulas As DataTable) As DataTable
            ' The column order matches the dia numbers: index dia - 1, so 1 is Monday and 6 is
            ' Saturday.
            Dim dias = {"Disciplina_2feira", "Disciplina_3feira", "Disciplina_4feira", "Disciplina_5feira", "Disciplina_6feira", "Disciplina_Sabado"}
            Dim dt As New DataTable("Horario")
            dt.Columns.Add("Horas", GetType(String))
            For Each c In dias
                dt.Columns.Add(c, GetType(String))
            Next
            ' Each row is one distinct "start - end" text, ordered as text. Lessons are grouped by
            ' their exact time strings, so differently written times make separate rows.
            For Each tempo In aulas.Rows.Cast(Of DataRow)().GroupBy(Function(x) Db.Str(x, "horainicio") & " - " & Db.Str(x, "horatermo")).OrderBy(Function(g) g.Key)
                Dim r = dt.NewRow()
                r("Horas") = tempo.Key
                For Each c In dias
                    r(c) = ""
                Next
                For Each a In tempo
                    Dim ix = Db.I(a, "dia") - 1
                    ' Days outside 1 to 6 are ignored. Two lessons in the same slot and day are
                    ' joined, as in "Mat 7A / Fís 8B".
                    If ix >= 0 AndAlso ix < dias.Length Then r(dias(ix)) = (CStr(r(dias(ix))) & If(CStr(r(dias(ix))) = "", "", " / ") & Db.Str(a, "texto")).Trim()
                Next
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Copies every grid row into a DiaHorario, one per time, keeping the grid's order.
        ''' </summary>
        Friend Function ParaDias(dt As DataTable) As List(Of Global.Relatorios.Common.SubHorario.DiaHorario)
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) New Global.Relatorios.Common.SubHorario.DiaHorario With {
                .Horas = r("Horas"), .Disciplina_2feira = r("Disciplina_2feira"), .Disciplina_3feira = r("Disciplina_3feira"), .Disciplina_4feira = r("Disciplina_4feira"),
                .Disciplina_5feira = r("Disciplina_5feira"), .Disciplina_6feira = r("Disciplina_6feira"), .Disciplina_Sabado = r("Disciplina_Sabado")}).ToList()
        End Function
    End Module

    ''' <summary>1st-cycle certificate (EB074).</summary>
    Partial Public Class EB074

        ''' <summary>
        ''' The student's 1st-cycle path: NomeAluno, FezNivelEnsinoTodo (enrolled in the four
        ''' years at the school), AnoLectivoConclusao (year of the 4th year concluded, 0 when
        ''' not), AnoLectivo4Ano (year of the 4th-year enrolment), PIEF; no row when the
        ''' student has no 1st-cycle enrolment.
        ''' </summary>
        Public Function Listar(idAluno As Integer) As DataTable
            ' c holds the student's enrolments whose year designation starts with the digits 1 to
            ' 4; a designation without leading digits gives null and is excluded.
            ' FezNivelEnsinoTodo needs all four years present. AnoLectivoConclusao is the latest
            ' 4th-year enrolment with situation key 4. The aggregate over c without GROUP BY, with
            ' HAVING count(*) > 0, returns no row at all when c is empty.
            Return QA("WITH c AS (SELECT m.pk_matricula, t.anolectivo, coalesce(m.fk_situacaodamatricula, 0) AS situacao, coalesce(m.alunopief, false) AS pief, " &
                        "substring(a.designacao FROM '^[0-9]+')::int AS ano FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                        "LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) WHERE m.fk_aluno = @a AND substring(a.designacao FROM '^[0-9]+')::int BETWEEN 1 AND 4) " &
                        "SELECT coalesce((SELECT nome FROM identaluno WHERE pk_identaluno = @a), '') AS ""NomeAluno"", " &
                        "(SELECT count(DISTINCT ano) FROM c) = 4 AS ""FezNivelEnsinoTodo"", " &
                        "coalesce((SELECT max(anolectivo) FROM c WHERE ano = 4 AND situacao = 4), 0) AS ""AnoLectivoConclusao"", " &
                        "coalesce((SELECT max(anolectivo) FROM c WHERE ano = 4), 0) AS ""AnoLectivo4Ano"", coalesce(bool_or(pief), false) AS ""PIEF"" " &
                        "FROM c HAVING count(*) > 0", "a", idAluno)
        End Function

    End Class

End Namespace

Namespace InovarServices.Consulta.Impressao

    ''' <summary>The timetable of a student's class in a week (EB067 for students).</summary>
    Partial Public Class EB067_Aluno

        ''' <summary>The timetable of the enrolment's class with its year, class, director and teaching.</summary>
        Public Function GetFormula(idMatricula As Integer, appItem As InovarMais.Core.Shared.AppItem, dataSemana As Date, comFinanciamento As Boolean, comProfessores As Boolean,
                                   novaVersao As Boolean) As Global.Relatorios.Alunos.EB067_HLT_PR.Formula
            ' The school year text comes from the anolectivo row of the class's year with no
            ' school (fk_escola IS NULL), or else from the year number itself. The level comes
            ' from the class, else from the school year.
            Dim t = QA("SELECT t.pk_turma, coalesce(a.designacao, '') AS ano, coalesce(t.designacao, '') AS turma, coalesce(p.nome, '') AS dt, coalesce(n.designacao, '') AS ensino, " &
                         "coalesce(al.anolectivo, t.anolectivo::text, '') AS anoletivo FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                         "LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) LEFT JOIN professor p ON p.pk_professor = t.fk_professordirectorturma " &
                         "LEFT JOIN nivelensino n ON n.pk_nivelensino = coalesce(t.fk_nivelensino, a.fk_nivelensino) LEFT JOIN anolectivo al ON al.ano = t.anolectivo AND al.fk_escola IS NULL " &
                         "WHERE m.pk_matricula = @m", "m", idMatricula)
            Dim f As New Global.Relatorios.Alunos.EB067_HLT_PR.Formula With {.ComFinanciamento = comFinanciamento, .Horario = New List(Of Global.Relatorios.Common.SubHorario.DiaHorario)}
            ' An unknown enrolment returns a Formula holding only ComFinanciamento and an empty
            ' timetable.
            If t.Rows.Count = 0 Then Return f
            Dim r = t.Rows(0)
            f.AnoEscolar = Db.Str(r, "ano") : f.Turma = Db.Str(r, "turma") : f.DiretorTurma = Db.Str(r, "dt") : f.Ensino = Db.Str(r, "ensino") : f.AnoLetivo = Db.Str(r, "anoletivo")
            ' The class's weekly grid, with each cell showing the subject's short name plus the
            ' room abbreviation in brackets when there is one, as in "Mat (S12)".
            f.Horario = EnsinoBasico.Impressao.HorarioSemanal.ParaDias(EnsinoBasico.Impressao.HorarioSemanal.Grelha(QA(
                "SELECT extract(isodow from h.dia)::int AS dia, coalesce(h.horainicio, '') AS horainicio, coalesce(h.horatermo, '') AS horatermo, " &
                "trim(coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, '') || CASE WHEN coalesce(s.abreviatura, '') <> '' THEN ' (' || s.abreviatura || ')' ELSE '' END) AS texto " &
                "FROM horario h LEFT JOIN disciplina d ON d.pk_disciplina = h.fk_disciplina LEFT JOIN sala s ON s.pk_sala = h.fk_sala WHERE h.fk_turma = @t", "t", Db.I(r, "pk_turma"))))
            Return f
        End Function

    End Class

End Namespace

Namespace InovarServices.Semestres.Relatorios

    ''' <summary>EB079 for an evaluation moment.</summary>
    Partial Public Class EB079
        Public Shared Function GetReport(pkTurma As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, ordenarAlfabeticamente As Boolean, numPautaTurmaProcesso As Boolean,
                                         trancado As Boolean, faltasPorCurso As Boolean, idEscola As Integer, acores As Boolean, comFaltasRecuperadas As Boolean,
                                         recuperadasOutraColuna As Boolean, verificaRF As Boolean, formatoNome As FormatoNomeAluno) As List(Of DataTable)
            ' EB013.Opcoes, with false, gives the moment key, the absence range and the date for
            ' the students' situation. Recovered-absence options are passed through unchanged.
            Dim o = EB013.Opcoes(pkTurma, momento, False)
            Return EnsinoBasico.Impressao.EB079.Mapa(pkTurma, o.IdMomento, o.Inicio, o.Termo, o.DataMax, ordenarAlfabeticamente, numPautaTurmaProcesso, trancado, comFaltasRecuperadas, recuperadasOutraColuna, formatoNome)
        End Function
    End Class

    ''' <summary>EB079I for an interim moment.</summary>
    Partial Public Class EB079I
        Public Shared Function GetReport(pkTurma As Integer, momentoIntercalar As InovarDal.IdentOrmModel.OrganizacaoPeriodo, ordenarAlfabeticamente As Boolean, numPautaTurmaProcesso As Boolean,
                                         trancado As Boolean, anoLectivo As Integer, verificaRF As Boolean, formatoNome As FormatoNomeAluno) As DataTable
            Dim o = EB013.Opcoes(pkTurma, momentoIntercalar, True)
            Return EnsinoBasico.Impressao.EB079.Mapa(pkTurma, o.IdMomento, o.Inicio, o.Termo, o.DataMax, ordenarAlfabeticamente, numPautaTurmaProcesso, trancado, False, False, formatoNome)(0)
        End Function
    End Class

End Namespace
