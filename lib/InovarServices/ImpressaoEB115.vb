Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>An evaluation parameter of a subject of a curriculum (table parametrocurriculodisciplina), with its domain.</summary>
    Partial Public Class DTOParametroCurriculoDisciplina
        Public Property PK_ParametroCurriculoDisciplina As Integer
        Public Property FK_MatrizCurricular As Integer
        Public Property FK_AreaParametroCurriculoDisciplina As Integer
        ''' <summary>
        ''' Holds the name of the parameter's area (areaparametrocurriculodisciplina), or an empty
        ''' string when the parameter has no area, since the query uses a LEFT JOIN with coalesce.
        ''' </summary>
        Public Property Nome_Dominio As String = ""
        Public Property Parametro As String = ""
        ''' <summary>
        ''' A null weight in the table arrives as 0, so a caller can't tell a missing weight from a
        ''' real zero.
        ''' </summary>
        Public Property Peso As Decimal
        Public Property Ordem As Integer
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class CurriculosService

        ''' <summary>
        ''' The evaluation parameters of a subject of a curricular matrix in a school year (those of
        ''' the year, else those with no year), by domain and order.
        ''' </summary>
        Public Function DaListaParametrosDisciplinaCurriculoBasicoOuSecundario(pkMatrizCurricular As Integer, anoLectivo As Integer) As List(Of DTOParametroCurriculoDisciplina)
            ' The parameters of the year replace the year-less ones entirely: if any parameter of
            ' the matrix has anolectivo = @a, only those are returned; otherwise only those with a
            ' null year are. For example, with A in 2023 and B with no year, 2023 gives only A and
            ' 2024 gives only B. Parameters with no area sort first (area order 0), and the key
            ' breaks ties so the order is stable.
            Return Db.Q("SELECT p.pk_parametrocurriculodisciplina, p.fk_matrizcurricular, coalesce(p.fk_areaparametrocurriculodisciplina, 0) AS fk_area, coalesce(a.nome, '') AS dominio, " &
                        "coalesce(p.parametro, '') AS parametro, coalesce(p.peso, 0) AS peso, coalesce(p.ordem, 0) AS ordem " &
                        "FROM parametrocurriculodisciplina p LEFT JOIN areaparametrocurriculodisciplina a ON a.pk_areaparametrocurriculodisciplina = p.fk_areaparametrocurriculodisciplina " &
                        "WHERE p.fk_matrizcurricular = @m AND (p.anolectivo = @a OR (p.anolectivo IS NULL AND NOT EXISTS (SELECT 1 FROM parametrocurriculodisciplina x WHERE x.fk_matrizcurricular = @m AND x.anolectivo = @a))) " &
                        "ORDER BY coalesce(a.ordem, 0), a.nome, p.ordem, p.pk_parametrocurriculodisciplina", "m", pkMatrizCurricular, "a", anoLectivo) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOParametroCurriculoDisciplina With {
                    .PK_ParametroCurriculoDisciplina = Db.I(r, "pk_parametrocurriculodisciplina"),
                    .FK_MatrizCurricular = Db.I(r, "fk_matrizcurricular"),
                    .FK_AreaParametroCurriculoDisciplina = Db.I(r, "fk_area"),
                    .Nome_Dominio = Db.Str(r, "dominio"),
                    .Parametro = Db.Str(r, "parametro"),
                    .Peso = CDec(r("peso")),
                    .Ordem = Db.I(r, "ordem")}).ToList()
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>
    ''' Grid of the evaluation parameters of a subject of a class (EB115): one row per pupil, one
    ''' column per domain, parameter and term level given by the caller.
    ''' </summary>
    Partial Public Class EB115

        ''' <summary>One column of the grid.</summary>
        Partial Public Class DTOBuilder
            ''' <summary>
            ''' Preenche groups the parameter columns by this key, and a domain column averages the
            ''' parameter columns that share its PK_Area.
            ''' </summary>
            Public Property PK_Area As Integer
            ''' <summary>
            ''' Used with the enrolment and the term to look up the pupil's grade in
            ''' avaliacaoparametro; it is ignored for domain and level columns.
            ''' </summary>
            Public Property PK_Parametro As Integer
            ''' <summary>
            ''' Cabecalho writes this as the column's title into Variavies("Coluna{i}").
            ''' </summary>
            Public Property Nome As String = ""
            Public Property PK_MatrizCurricular As Integer
            ''' <summary>The column of a domain: the mean of the pupil's grades in its parameters.</summary>
            Public Property IsDominio As Boolean
            ''' <summary>The column of the subject's level in the term.</summary>
            Public Property IsNivel As Boolean
            ''' <summary>The classic term (1, 2, 3).</summary>
            Public Property Periodo As Integer
            ''' <summary>The term or semester of the school's organisation (Nothing for classic terms).</summary>
            Public Property OrganizacaoPeriodo As InovarDal.IdentOrmModel.OrganizacaoPeriodo

            ''' <summary>
            ''' Builds a column for a classic term; OrganizacaoPeriodo stays Nothing, so Preenche
            ''' always keys its grades by Periodo.
            ''' </summary>
            Public Sub New(pkArea As Integer, pkParametro As Integer, nome As String, pkMatrizCurricular As Integer, isDominio As Boolean, isNivel As Boolean, periodo As Integer)
                Me.PK_Area = pkArea
                Me.PK_Parametro = pkParametro
                Me.Nome = nome
                Me.PK_MatrizCurricular = pkMatrizCurricular
                Me.IsDominio = isDominio
                Me.IsNivel = isNivel
                Me.Periodo = periodo
            End Sub

            Public Sub New(pkArea As Integer, pkParametro As Integer, nome As String, pkMatrizCurricular As Integer, isDominio As Boolean, isNivel As Boolean, periodo As InovarDal.IdentOrmModel.OrganizacaoPeriodo)
                ' The chained constructor must run first, so the classic term is taken from the
                ' organisation's period, or set to 0 when none is given, before the period object
                ' itself is kept.
                Me.New(pkArea, pkParametro, nome, pkMatrizCurricular, isDominio, isNivel, If(periodo Is Nothing, 0, periodo.PeriodoClassico))
                ' Kept so that ListarSemestre can key the grades by the period's Id rather than by
                ' its classic term.
                Me.OrganizacaoPeriodo = periodo
            End Sub
        End Class

        ''' <summary>
        ''' The grid (Tabela: Numero, Nome, Coluna1..ColunaN) and its header values (Variavies:
        ''' AnoLectivo, NomeTurma, CicloEnsino, DL, Disciplina, Ano, then Coluna{i} with each
        ''' column's title and PintarColuna{i} True for the domain and level columns).
        ''' </summary>
        Partial Public Class DTO
            ''' <summary>
            ''' Cabecalho adds the columns and Preenche adds the rows afterwards, so a DTO must pass
            ''' through Cabecalho before Preenche fills it.
            ''' </summary>
            Public Property Tabela As New DataTable
            Public Property Variavies As New Dictionary(Of String, Object)
        End Class

        ''' <summary>
        ''' Builds the header values and the empty table from the class; column i of the table
        ''' (1-based) matches colunas(i - 1), and Preenche relies on that match.
        ''' </summary>
        Private Shared Function Cabecalho(pkTurma As Integer, pkDisciplina As Integer, colunas As List(Of DTOBuilder)) As DTO
            Dim dto As New DTO
            ' The cycle comes from the class's own teaching level, or failing that from the level
            ' of its school year.
            Dim t = Db.Q("SELECT coalesce(t.anolectivo, 0) AS anolectivo, coalesce(nullif(n.nomeextensoparaturma, ''), n.designacao, '') AS ano, coalesce(ne.designacao, '') AS ciclo, " &
                         "coalesce(c.decretolei, '') AS dl FROM turma t LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano " &
                         "LEFT JOIN nivelensino ne ON ne.pk_nivelensino = coalesce(t.fk_nivelensino, n.fk_nivelensino) LEFT JOIN curso c ON c.pk_curso = t.fk_curso WHERE t.pk_turma = @t", "t", pkTurma)
            ' When the class is not found, every header value built from this query falls back to
            ' 0 or an empty string.
            Dim ano = If(t.Rows.Count = 0, 0, Db.I(t.Rows(0), "anolectivo"))
            ' A school year of 2023 shows as "2023/2024"; 0 shows as an empty string.
            dto.Variavies("AnoLectivo") = If(ano = 0, "", ano & "/" & (ano + 1))
            dto.Variavies("NomeTurma") = (New TurmaService).DaNomeTurmaComAno(pkTurma, True)
            dto.Variavies("CicloEnsino") = If(t.Rows.Count = 0, "", Db.Str(t.Rows(0), "ciclo"))
            dto.Variavies("DL") = If(t.Rows.Count = 0, "", Db.Str(t.Rows(0), "dl"))
            ' When the query finds no subject and yields Nothing, If turns it into an empty string
            ' before ToString.
            dto.Variavies("Disciplina") = If(Db.S("SELECT nomeextenso FROM disciplina WHERE pk_disciplina = @d", "d", pkDisciplina), "").ToString()
            dto.Variavies("Ano") = If(t.Rows.Count = 0, "", Db.Str(t.Rows(0), "ano"))
            dto.Tabela.Columns.Add("Numero", GetType(Integer))
            dto.Tabela.Columns.Add("Nome", GetType(String))
            For i As Integer = 1 To colunas.Count
                dto.Tabela.Columns.Add("Coluna" & i, GetType(String))
                dto.Variavies("Coluna" & i) = colunas(i - 1).Nome
                ' Marks the domain and level columns so the report can shade them.
                dto.Variavies("PintarColuna" & i) = colunas(i - 1).IsDominio OrElse colunas(i - 1).IsNivel
            Next
            ' Lets the report know how many of the Coluna{i} entries to read.
            dto.Variavies("NumeroColunas") = colunas.Count
            Return dto
        End Function

        ''' <summary>The pupils of the class who take the subject (soMatriculados: only those whose enrolment is current), in class order.</summary>
        Private Shared Function Alunos(pkTurma As Integer, pkDisciplina As Integer, soMatriculados As Boolean) As DataTable
            ' With soMatriculados False, every enrolment of the class is listed; with True, only
            ' those whose situation is 1 or null. Enrolments with no lines (linhamatricula) are
            ' always kept, while those with lines need one for an offer of this subject. Rows are
            ' sorted by class number, then by name.
            Return Db.Q("SELECT m.pk_matricula, coalesce(m.numeroordemturma, 0) AS numero, coalesce(a.nome, '') AS nome FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                        "WHERE m.fk_turma = @t AND (NOT @s OR coalesce(m.fk_situacaodamatricula, 1) = 1) " &
                        "AND (NOT EXISTS (SELECT 1 FROM linhamatricula l WHERE l.fk_matricula = m.pk_matricula) OR EXISTS (SELECT 1 FROM linhamatricula l JOIN ofertaturno ot ON ot.pk_ofertaturno = l.fk_ofertaturno " &
                        "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                        "WHERE l.fk_matricula = m.pk_matricula AND mc.fk_disciplina = @d)) ORDER BY m.numeroordemturma, a.nome", "t", pkTurma, "d", pkDisciplina, "s", soMatriculados)
        End Function

        ''' <summary>
        ''' Replaces commas with dots, then drops values that are not numeric (empty or qualitative
        ''' grades) before averaging. For example, "3,4", "4" and "" give 3.4 and 4, averaging 3.7,
        ''' which shows as "3,7" in pt-PT. Whole results lose the decimal, so 4.0 shows as "4"; with
        ''' nothing numeric the result is an empty string.
        ''' </summary>
        Private Shared Function Media(notas As IEnumerable(Of String)) As String
            Dim v = notas.Select(Function(n) n.Replace(",", ".")).Where(Function(n) IsNumeric(n) OrElse Double.TryParse(n, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, Nothing)) _
                .Select(Function(n) Double.Parse(n, Globalization.CultureInfo.InvariantCulture)).ToList()
            If v.Count = 0 Then Return ""
            Return Math.Round(v.Average(), 1).ToString("0.#", Globalization.CultureInfo.GetCultureInfo("pt-PT"))
        End Function

        ''' <summary>
        ''' Loads every grade of the listed enrolments in two queries, then fills one row per pupil,
        ''' with one cell per column.
        ''' </summary>
        Private Shared Function Preenche(dto As DTO, alunos As DataTable, pkDisciplina As Integer, colunas As List(Of DTOBuilder), porOrganizacao As Boolean) As DTO
            Dim mats = alunos.Rows.Cast(Of DataRow)().Select(Function(r) Db.I(r, "pk_matricula")).ToList()
            ' Both queries and the lookup keys use this same period key: the classic term, or the
            ' organisation period's id with 0 when it is null.
            Dim chavePer = If(porOrganizacao, "coalesce(fk_organizacaoperiodo, 0)", "periodo")
            ' Keys have the form "enrolment|parameter|period". ToDictionary throws on a repeated
            ' key, so each enrolment, parameter and period must have at most one row.
            Dim notasPar = Db.Q("SELECT fk_matricula, fk_parametrocurriculodisciplina, " & chavePer & " AS per, coalesce(nota, '') AS nota FROM avaliacaoparametro WHERE fk_matricula = ANY(@m)", "m", Db.Arr(mats)) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "fk_matricula") & "|" & Db.I(r, "fk_parametrocurriculodisciplina") & "|" & Db.I(r, "per"), Function(r) Db.Str(r, "nota"))
            ' DISTINCT ON keeps only the latest row (highest pk_avaliacaodisciplina) per enrolment
            ' and period, which makes the keys of niveis unique.
            Dim niveis = Db.Q("SELECT DISTINCT ON (fk_matricula, " & chavePer & ") fk_matricula, " & chavePer & " AS per, coalesce(nota, '') AS nota FROM avaliacaodisciplina " &
                              "WHERE fk_matricula = ANY(@m) AND fk_disciplina = @d ORDER BY fk_matricula, " & chavePer & ", pk_avaliacaodisciplina DESC", "m", Db.Arr(mats), "d", pkDisciplina) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "fk_matricula") & "|" & Db.I(r, "per"), Function(r) Db.Str(r, "nota"))
            ' Maps each area to the distinct parameter keys among the grid's own parameter
            ' columns, so a domain averages only the parameters shown in the grid, not all the
            ' parameters of its area.
            Dim parametrosDaArea = colunas.Where(Function(c) Not c.IsDominio AndAlso Not c.IsNivel).GroupBy(Function(c) c.PK_Area).ToDictionary(Function(g) g.Key, Function(g) g.Select(Function(c) c.PK_Parametro).Distinct().ToList())
            For Each a As DataRow In alunos.Rows
                Dim pkM = Db.I(a, "pk_matricula")
                Dim linha = dto.Tabela.NewRow()
                linha("Numero") = Db.I(a, "numero")
                linha("Nome") = Db.Str(a, "nome")
                For i As Integer = 0 To colunas.Count - 1
                    Dim c = colunas(i)
                    ' Under ListarSemestre, a column whose period has Id 12 looks up key "…|12";
                    ' under Listar, or when the column has no period object, it uses Periodo, for
                    ' example 2.
                    Dim per = If(porOrganizacao AndAlso c.OrganizacaoPeriodo IsNot Nothing, c.OrganizacaoPeriodo.Id, c.Periodo)
                    Dim valor As String = ""
                    If c.IsNivel Then
                        ' When the key is missing, TryGetValue sets valor to Nothing, which is
                        ' written as an empty string below.
                        niveis.TryGetValue(pkM & "|" & per, valor)
                    ElseIf c.IsDominio Then
                        ' A domain with no parameter columns gets an empty list, and so an empty
                        ' cell.
                        Dim pars = If(parametrosDaArea.ContainsKey(c.PK_Area), parametrosDaArea(c.PK_Area), New List(Of Integer))
                        ' Missing grades become empty strings, which Media discards, so the mean
                        ' uses only the grades that exist.
                        valor = Media(pars.Select(Function(p) If(notasPar.ContainsKey(pkM & "|" & p & "|" & per), notasPar(pkM & "|" & p & "|" & per), "")))
                    Else
                        notasPar.TryGetValue(pkM & "|" & c.PK_Parametro & "|" & per, valor)
                    End If
                    linha("Coluna" & (i + 1)) = If(valor, "")
                Next
                dto.Tabela.Rows.Add(linha)
            Next
            Return dto
        End Function

        ''' <summary>The grid of a subject of a class by classic terms.</summary>
        Public Function Listar(pkTurma As Integer, pkDisciplina As Integer, colunas As List(Of DTOBuilder), soMatriculados As Boolean) As DTO
            ' Classic terms, so grades are keyed by each column's Periodo.
            Return Preenche(Cabecalho(pkTurma, pkDisciplina, colunas), Alunos(pkTurma, pkDisciplina, soMatriculados), pkDisciplina, colunas, False)
        End Function

        ''' <summary>
        ''' The grid of a subject of a class by the terms or semesters of the school's organisation;
        ''' the option group (pkGrupo) and kind of subject (pkTipo) of the matrix go to the header.
        ''' </summary>
        Public Function ListarSemestre(pkTurma As Integer, pkDisciplina As Integer, colunas As List(Of DTOBuilder), soMatriculados As Boolean, pkGrupo As Integer, pkTipo As Integer) As DTO
            ' The header is built first, so the two extra values below sit beside the standard
            ' ones before the rows are filled.
            Dim dto = Cabecalho(pkTurma, pkDisciplina, colunas)
            ' An unknown option group yields an empty string.
            dto.Variavies("GrupoOpcao") = If(Db.S("SELECT designacao FROM grupoopcaodisciplinar WHERE pk_grupoopcaodisciplinar = @g", "g", pkGrupo), "").ToString()
            dto.Variavies("TipoDisciplina") = pkTipo
            ' Passing True makes Preenche key the grades by fk_organizacaoperiodo, using each
            ' column's period Id.
            Return Preenche(dto, Alunos(pkTurma, pkDisciplina, soMatriculados), pkDisciplina, colunas, True)
        End Function

    End Class

End Namespace
