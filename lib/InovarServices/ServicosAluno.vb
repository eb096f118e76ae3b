Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>A student's address, postal code, parish, county, birthplace and nationality, as printed.</summary>
    Partial Public Class DTOMoradaNaturalidadeAluno
        Public Property Morada As String = ""
        Public Property CodigoPostal As String = ""
        Public Property Localidade As String = ""
        Public Property Freguesia As String = ""
        Public Property Concelho As String = ""
        ''' <summary>The birthplace (parish, county, district; the country for a student born abroad).</summary>
        Public Property Naturalidade As New DTONaturalidadeAluno
        Public Property Nacionalidade As String = ""
    End Class

    ''' <summary>
    ''' A student's birthplace: parish, county and district, or the country when he was born
    ''' abroad (Estrangeiro). As text it is "parish, county" (or the country).
    ''' </summary>
    Partial Public Class DTONaturalidadeAluno
        Public Property Freguesia As String = ""
        Public Property Distrito As String = ""
        Public Property Estrangeiro As Boolean
        Public Property NaturalidadePais As String = ""
        Public Property Texto As String = ""

        Public Shared Widening Operator CType(texto As String) As DTONaturalidadeAluno
            Return New DTONaturalidadeAluno With {.Texto = If(texto, "")}
        End Operator

        Public Shared Widening Operator CType(n As DTONaturalidadeAluno) As String
            Return If(n Is Nothing, "", n.Texto)
        End Operator

        Public Overrides Function ToString() As String
            Return Texto
        End Function
    End Class

    ''' <summary>A student's name, process number and enrolment.</summary>
    Partial Public Class DTOAlunoIdentSimples
        Public Property IdAluno As Integer
        Public Property Nome As String = ""
        Public Property Processo As Integer
        Public Property FK_Matricula As Integer
    End Class

    ''' <summary>A student's enrolment in a school year with its year and class (DaAnoTurmaAlunoV2).</summary>
    Partial Public Class DTOAnoTurmaAluno
        Public Property Fk_Matricula As Integer
        Public Property Fk_Turma As Integer
        Public Property Turma As String = ""
        Public Property Fk_Ano As Integer
        Public Property NomeAno As String = ""
        Public Property Fk_AnoNaTurma As Integer
        Public Property AnoNaTurma As String = ""
        Public Property NumeroOrdem As Integer
        Public Property Fk_SituacaoDaMatricula As Integer
        Public Property DataSituacao As Date?
        Public Property DesignacaoNivel As String = ""
        Public Property ArtisticoIntegrado As Boolean
        Public Property Escalao As Integer
        Public Property Transitou As String = ""
    End Class

    ''' <summary>A brother or sister of a student (table irmaoaluno).</summary>
    Partial Public Class DTOIrmaoAluno
        Public Property FK_AlunoRelacionado As Integer
        Public Property NomeAlunoRelacionado As String = ""
        Public Property NumeroProcesso As Integer
        Public Property Turma As String = ""
    End Class

    ''' <summary>A person to call in an emergency about a student (table contactourgentealuno).</summary>
    Partial Public Class DTOContactoUrgenteAluno
        Public Property NomeContacto As String = ""
        Public Property Contacto As String = ""
        Public Property FK_Parentesco As Integer
        Public Property Parentesco As String = ""
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class AlunoService

        ''' <summary>The student's name (identaluno.nome); "" when unknown.</summary>
        Public Function ListarNomeAluno(pkAluno As Integer) As String
            Dim o = Db.S("SELECT nome FROM identaluno WHERE pk_identaluno = @a", "a", pkAluno)
            Return If(o Is Nothing, "", CStr(o).Trim())
        End Function

        ''' <summary>
        ''' The student's address with postal code, parish and county of residence, birthplace
        ''' (parish of birth) and nationality; empty texts where unknown.
        ''' </summary>
        Public Function Get_DadosMoradaNaturalidade(pkAluno As Integer) As DTOMoradaNaturalidadeAluno
            Dim dto As New DTOMoradaNaturalidadeAluno
            Dim dt = Db.Q("SELECT coalesce(a.residencia, '') AS morada, coalesce(cp.cp4, '') AS cp4, coalesce(cp.cp3, '') AS cp3, coalesce(cp.localidade, '') AS localidade, " &
                          "coalesce(fr.freguesia, '') AS freguesia, coalesce(co.concelho, '') AS concelho, coalesce(fn.freguesia, '') AS naturalidade, " &
                          "coalesce(cn.concelho, '') AS concelhonat, coalesce(dn.distrito, '') AS distritonat, coalesce(n.nacionalidade, '') AS nacionalidade, " &
                          "coalesce(np.nacionalidade, '') AS paisnat, a.id_naturalidadepais " &
                          "FROM identaluno a LEFT JOIN codigopostal cp ON cp.pk_codigopostal = a.id_codigo_postal " &
                          "LEFT JOIN freguesias_misi fr ON fr.pk_freguesias_misi = a.id_freguesia_residencia " &
                          "LEFT JOIN concelhos_misi co ON co.codigo = left(fr.codigo, 4) " &
                          "LEFT JOIN freguesias_misi fn ON fn.pk_freguesias_misi = a.id_naturalidade " &
                          "LEFT JOIN concelhos_misi cn ON cn.codigo = left(fn.codigo, 4) LEFT JOIN distritos_misi dn ON dn.codigo = left(fn.codigo, 2) " &
                          "LEFT JOIN nacionalidade_misi np ON np.pk_nacionalidade_misi = a.id_naturalidadepais " &
                          "LEFT JOIN nacionalidade_misi n ON n.pk_nacionalidade_misi = a.id_nacionalidade WHERE a.pk_identaluno = @a", "a", pkAluno)
            If dt.Rows.Count = 0 Then Return dto
            Dim r = dt.Rows(0)
            dto.Morada = Db.Str(r, "morada")
            dto.CodigoPostal = If(Db.Str(r, "cp4") = "", "", Db.Str(r, "cp4") & "-" & Db.Str(r, "cp3"))
            dto.Localidade = Db.Str(r, "localidade")
            dto.Freguesia = Db.Str(r, "freguesia")
            dto.Concelho = Db.Str(r, "concelho")
            dto.Residencia = New DTOResidenciaAluno With {.Morada = dto.Morada, .CodigoPostal = dto.CodigoPostal, .Localidade = dto.Localidade, .Freguesia = dto.Freguesia, .Concelho = dto.Concelho}
            ' born abroad: a country of birth and no Portuguese parish
            Dim estrangeiro = Db.Str(r, "naturalidade") = "" AndAlso Db.Str(r, "paisnat") <> ""
            dto.Naturalidade = New DTONaturalidadeAluno With {.Freguesia = Db.Str(r, "naturalidade"), .Concelho = Db.Str(r, "concelhonat"), .Distrito = Db.Str(r, "distritonat"),
                .Estrangeiro = estrangeiro, .NaturalidadePais = If(estrangeiro, Db.Str(r, "paisnat"), "Portugal"),
                .Texto = If(estrangeiro, Db.Str(r, "paisnat"), If(Db.Str(r, "concelhonat") <> "", Db.Str(r, "naturalidade") & ", " & Db.Str(r, "concelhonat"), Db.Str(r, "naturalidade")))}
            dto.Nacionalidade = Db.Str(r, "nacionalidade")
            Return dto
        End Function

    End Class

    Partial Public Class PDAsService

        ''' <summary>True when the absences of the class are counted by school days rather than by lessons (turma.faltaspordia, else the level's setting).</summary>
        Public Function PorDia(pkTurma As Integer) As Boolean
            Dim o = Db.S("SELECT coalesce(t.faltaspordia, n.faltaspordia, false) FROM turma t LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
                         "LEFT JOIN nivelensino n ON n.pk_nivelensino = coalesce(t.fk_nivelensino, a.fk_nivelensino) WHERE t.pk_turma = @t", "t", pkTurma)
            Return o IsNot Nothing AndAlso CBool(o)
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class AlunoService

        Private Const SelectAnoTurma As String =
            "SELECT m.pk_matricula, m.fk_turma, coalesce(t.designacao, '') AS turma, coalesce(t.fk_ano, 0) AS fk_ano, coalesce(a.designacao, '') AS nomeano, " &
            "coalesce(m.fk_anonaturma, t.fk_ano, 0) AS fk_anonaturma, coalesce(an.designacao, a.designacao, '') AS anonaturma, coalesce(m.numeroordemturma, 0) AS numeroordem, " &
            "coalesce(m.fk_situacaodamatricula, 0) AS fk_situacao, m.datasituacaodamatricula, coalesce(n.designacao, '') AS nivel, " &
            "coalesce(m.ensinoartisticointegrado, false) AS artistico, coalesce(m.escalaoase, 0) AS escalao, coalesce(m.transitaextenso, '') AS transita, t.anolectivo " &
            "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
            "LEFT JOIN nomeanoescolar an ON an.pk_nomeanoescolar = m.fk_anonaturma " &
            "LEFT JOIN nivelensino n ON n.pk_nivelensino = coalesce(m.fk_nivel, t.fk_nivelensino, an.fk_nivelensino, a.fk_nivelensino) "

        ''' <summary>
        ''' The student's enrolment in a school year (the latest) with its class and year;
        ''' Nothing when he has none that year.
        ''' </summary>
        Public Function DaAnoTurmaAlunoV2(pkAluno As Integer, anoLectivo As Integer) As DTOAnoTurmaAluno
            Dim dt = Db.Q(SelectAnoTurma & "WHERE m.fk_aluno = @a AND t.anolectivo = @y ORDER BY m.datamatricula DESC NULLS LAST, m.pk_matricula DESC LIMIT 1", "a", pkAluno, "y", anoLectivo)
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            Return New DTOAnoTurmaAluno With {
                .Fk_Matricula = Db.I(r, "pk_matricula"), .Fk_Turma = Db.I(r, "fk_turma"), .Turma = Db.Str(r, "turma"),
                .Fk_Ano = Db.I(r, "fk_ano"), .NomeAno = Db.Str(r, "nomeano"), .Fk_AnoNaTurma = Db.I(r, "fk_anonaturma"), .AnoNaTurma = Db.Str(r, "anonaturma"),
                .NumeroOrdem = Db.I(r, "numeroordem"), .Fk_SituacaoDaMatricula = Db.I(r, "fk_situacao"), .DataSituacao = Db.DN(r, "datasituacaodamatricula"),
                .DesignacaoNivel = Db.Str(r, "nivel"), .ArtisticoIntegrado = Db.B(r, "artistico"), .Escalao = Db.I(r, "escalao"), .Transitou = Db.Str(r, "transita")}
        End Function

        ''' <summary>
        ''' The student's enrolments in a school year, in enrolment order, each as "year#class#class
        ''' key#number in the class#level#enrolment key#situation#situation date#year key#ASE step
        ''' letter#passed (True/False)#course class (True/False)".
        ''' </summary>
        Public Function DaAnoTurmaAluno(pkAluno As Integer, anoLectivo As Integer) As List(Of String)
            Return Db.Q(SelectAnoTurma.Replace(" t.anolectivo ", " t.anolectivo, coalesce(t.fk_curso, 0) AS fk_curso, (coalesce(m.transitaextenso, '') ILIKE 'transit%' " &
                "OR coalesce(m.transitaextenso, '') ILIKE 'aprovad%' OR coalesce(m.transitaextenso, '') ILIKE 'conclu%') AS passou ") & "WHERE m.fk_aluno = @a AND t.anolectivo = @y ORDER BY m.datamatricula NULLS FIRST, m.pk_matricula", "a", pkAluno, "y", anoLectivo) _
                .Rows.Cast(Of DataRow)().Select(Function(r) String.Join("#", Db.Str(r, "anonaturma"), Db.Str(r, "turma"), Db.I(r, "fk_turma").ToString(), Db.I(r, "numeroordem").ToString(),
                    Db.Str(r, "nivel"), Db.I(r, "pk_matricula").ToString(), Db.I(r, "fk_situacao").ToString(),
                    If(Db.DN(r, "datasituacaodamatricula").HasValue, Db.DN(r, "datasituacaodamatricula").Value.ToString("dd/MM/yyyy"), ""),
                    Db.I(r, "fk_anonaturma").ToString(), If(Db.I(r, "escalao") > 0, ChrW(AscW("A"c) + Db.I(r, "escalao") - 1).ToString(), ""),
                    Db.B(r, "passou").ToString(), (Db.I(r, "fk_curso") > 0).ToString())).ToList()
        End Function

        ''' <summary>The latest school year (calendar year) in which the student was enrolled; 0 when never.</summary>
        Public Function DaUltimoAnoLectivoFrequentadoPeloAluno(pkAluno As Integer) As Integer
            Return Db.Int("SELECT max(t.anolectivo) FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = @a", "a", pkAluno)
        End Function

        ''' <summary>The student's name and process number, with his latest enrolment; an empty one when unknown.</summary>
        Public Function GetIdentificacaoSimples(pkAluno As Integer) As DTOAlunoIdentSimples
            Dim dto As New DTOAlunoIdentSimples With {.IdAluno = pkAluno}
            Dim dt = Db.Q("SELECT coalesce(a.nome, '') AS nome, coalesce(a.numeroprocesso, 0) AS processo, " &
                          "(SELECT m.pk_matricula FROM matricula m WHERE m.fk_aluno = a.pk_identaluno ORDER BY m.pk_matricula DESC LIMIT 1) AS matricula " &
                          "FROM identaluno a WHERE a.pk_identaluno = @a", "a", pkAluno)
            If dt.Rows.Count = 0 Then Return dto
            dto.Nome = Db.Str(dt.Rows(0), "nome")
            dto.Processo = Db.I(dt.Rows(0), "processo")
            dto.FK_Matricula = Db.I(dt.Rows(0), "matricula")
            Return dto
        End Function

        ''' <summary>The brothers and sisters of a student (table irmaoaluno), with the class each attends in the school year.</summary>
        Public Shared Function DaListaIrmaosAlunoDetalhada(pkAluno As Integer, anoLectivo As Integer) As List(Of DTOIrmaoAluno)
            Return Db.Q("SELECT i.fk_alunorelacionado, coalesce(a.nome, '') AS nome, coalesce(a.numeroprocesso, 0) AS processo, " &
                        "coalesce((SELECT t.designacao FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = i.fk_alunorelacionado AND t.anolectivo = @y " &
                        "ORDER BY m.pk_matricula DESC LIMIT 1), '') AS turma FROM irmaoaluno i JOIN identaluno a ON a.pk_identaluno = i.fk_alunorelacionado WHERE i.fk_aluno = @a",
                        "a", pkAluno, "y", anoLectivo).Rows.Cast(Of DataRow)().Select(Function(r) New DTOIrmaoAluno With {
                            .FK_AlunoRelacionado = Db.I(r, "fk_alunorelacionado"), .NomeAlunoRelacionado = Db.Str(r, "nome"),
                            .NumeroProcesso = Db.I(r, "processo"), .Turma = Db.Str(r, "turma")}).ToList()
        End Function

        ''' <summary>The emergency contacts of a student (table contactourgentealuno) with the relationship's name.</summary>
        Public Shared Function DaListaContactosUrgentesAluno(pkAluno As Integer) As List(Of DTOContactoUrgenteAluno)
            Return Db.Q("SELECT coalesce(c.nome, '') AS nome, coalesce(c.contacto, '') AS contacto, coalesce(c.fk_parentesco, 0) AS fk_parentesco, coalesce(p.parentesco, '') AS parentesco " &
                        "FROM contactourgentealuno c LEFT JOIN parentesco_misi p ON p.pk_parentesco_misi = c.fk_parentesco WHERE c.fk_aluno = @a", "a", pkAluno) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOContactoUrgenteAluno With {
                    .NomeContacto = Db.Str(r, "nome"), .Contacto = Db.Str(r, "contacto"), .FK_Parentesco = Db.I(r, "fk_parentesco"), .Parentesco = Db.Str(r, "parentesco")}).ToList()
        End Function

        ''' <summary>The date of the student's next vaccine due on or after the date given (table vacinaaluno), as dd/MM/yyyy; "" when none.</summary>
        Public Shared Function GetStringDataProximaVacina(pkAluno As Integer, data As Date) As String
            Dim o = Db.S("SELECT min(dataproxima) FROM vacinaaluno WHERE fk_aluno = @a AND dataproxima >= @d", "a", pkAluno, "d", data)
            Return If(o Is Nothing, "", CDate(o).ToString("dd/MM/yyyy"))
        End Function

    End Class

End Namespace

Namespace InovarServices

    Partial Public Class ClassesNotas
        ''' <summary>The name of the band, e.g. "Insuficiente".</summary>
        Public Property Nome As String = ""
        ''' <summary>The grades (as written) that fall in the band, lowest first.</summary>
        Public Property Gama As New List(Of String)

        ''' <summary>The grades of the merit bands: every band from the fourth on (bands 0 and 1 negative, 2 to 4 positive, 3 and 4 merit).</summary>
        Public Shared Function GetMeritoFlattened(classes As IEnumerable(Of ClassesNotas)) As IEnumerable(Of String)
            If classes Is Nothing Then Return Enumerable.Empty(Of String)()
            Return classes.Skip(3).SelectMany(Function(c) c.Gama).ToList()
        End Function
    End Class

End Namespace
