Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    ''' <summary>School years of a school (table anolectivo).</summary>
    Partial Public Class AnoLectivoService

        ''' <summary>The key of the active school year of a school; 0 when none is active.</summary>
        Public Function DaPKAnoLectivoActivo(idEscola As Integer) As Integer
            Return Db.Int("SELECT pk_anolectivo FROM anolectivo WHERE fk_escola = @e AND activo ORDER BY ano DESC LIMIT 1", "e", idEscola)
        End Function

        ''' <summary>The calendar year of the active school year of a school; 0 when none is active.</summary>
        Public Function GetAnoLectivoActivo(idEscola As Integer) As Integer
            Return Db.Int("SELECT ano FROM anolectivo WHERE fk_escola = @e AND activo ORDER BY ano DESC LIMIT 1", "e", idEscola)
        End Function

        Public Function DaPKAnoLectivoAno(idEscola As Integer, ano As Integer) As Integer
            Return Db.Int("SELECT pk_anolectivo FROM anolectivo WHERE fk_escola = @e AND ano = @a", "e", idEscola, "a", ano)
        End Function

        ''' <summary>The year after the last school year of the school (the current year when there is none).</summary>
        Public Function DaProximoAnoLectivoDisponivel(idEscola As Integer) As Integer
            Dim o = Db.S("SELECT max(ano) FROM anolectivo WHERE fk_escola = @e", "e", idEscola)
            Return If(o Is Nothing, Date.Today.Year, CInt(o) + 1)
        End Function

        ''' <summary>Saves a school year (new or existing, by school and year).</summary>
        Public Sub GravaDadosAnoLectivo(dto As DTOAnoLectivo, utilizador As String, ip As String)
            Dim pk = DaPKAnoLectivoAno(dto.FK_Escola, dto.Ano)
            If pk = 0 Then
                Db.X("INSERT INTO anolectivo (fk_escola, ano, anolectivox, periodoactivo, activo, utilizador, ip, datamodificacao) VALUES (@e, @a, @x, @p, FALSE, @u, @ip, now())",
                     "e", dto.FK_Escola, "a", dto.Ano, "x", dto.AnoLectivoX, "p", dto.PeriodoActivo, "u", utilizador, "ip", ip)
            Else
                Db.X("UPDATE anolectivo SET anolectivox = @x, periodoactivo = @p, utilizador = @u, ip = @ip, datamodificacao = now() WHERE pk_anolectivo = @pk",
                     "x", dto.AnoLectivoX, "p", dto.PeriodoActivo, "u", utilizador, "ip", ip, "pk", pk)
            End If
        End Sub

        ''' <summary>Makes the year the only active school year of the school.</summary>
        Public Sub ActivarAnoLectivo(idEscola As Integer, ano As Integer, utilizador As String, ip As String)
            Db.X("UPDATE anolectivo SET activo = (ano = @a), utilizador = CASE WHEN ano = @a THEN @u ELSE utilizador END, ip = CASE WHEN ano = @a THEN @ip ELSE ip END WHERE fk_escola = @e",
                 "a", ano, "u", utilizador, "ip", ip, "e", idEscola)
        End Sub

        ''' <summary>The lesson times of the timetable of a class's school (table tempolectivo).</summary>
        Public Function DaTemposLectivos(idTurma As Integer) As List(Of DTOTempoLectivoTurma)
            Return Db.Q("SELECT tl.pk_tempolectivo, tl.tempo, tl.horainicio, tl.horatermo FROM tempolectivo tl JOIN turma t ON t.fk_escola = tl.fk_escola " &
                        "WHERE t.pk_turma = @t ORDER BY tl.horainicio, tl.tempo", "t", idTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOTempoLectivoTurma With {
                    .PK_TempoLectivoTurma = Db.I(r, "pk_tempolectivo"),
                    .Tempo = Db.Str(r, "tempo"),
                    .HoraInicio = Db.Str(r, "horainicio"),
                    .HoraTermo = Db.Str(r, "horatermo")}).ToList()
        End Function

        ''' <summary>
        ''' Records, for the classes given, which ones have no term dates in their evaluation
        ''' configuration (table turmasemdatas), so that the management can complete them.
        ''' </summary>
        Public Sub VerificaTurmasSemDatas(anoLectivo As Integer, turmas As List(Of Integer), lookup As DadosExtraTurmaLookup, utilizador As String, ip As String)
            Dim semDatas As New List(Of Integer)
            For Each pk In If(turmas, New List(Of Integer))
                If Not lookup.Exists(InovarMais.Core.Shared.AppItem.EnsinoBasico, pk, IDadosExtraTurmaService.Key.Avaliacoes) Then semDatas.Add(pk)
            Next
            Db.X("DELETE FROM turmasemdatas WHERE anolectivo = @a", "a", anoLectivo)
            For Each pk In semDatas
                Db.X("INSERT INTO turmasemdatas (anolectivo, fk_turma, utilizador, ip, data) VALUES (@a, @t, @u, @ip, now())", "a", anoLectivo, "t", pk, "u", utilizador, "ip", ip)
            Next
        End Sub

    End Class

    ''' <summary>Teachers and their posts.</summary>
    Partial Public Class ProfessorService

        ''' <summary>The classes of which the teacher is class director (DT) in the school year.</summary>
        Public Function DaListaPKTurmasProfDT(pkProfessor As Integer, anoLectivo As Integer) As List(Of Integer)
            Return Db.Ints("SELECT pk_turma FROM turma WHERE fk_professordirectorturma = @p AND anolectivo = @a", "p", pkProfessor, "a", anoLectivo)
        End Function

        ''' <summary>The classes of which the teacher is course director (DC) in the school year.</summary>
        Public Function DaListaPKTurmasProfDC(pkProfessor As Integer, anoLectivo As Integer) As List(Of Integer)
            Return Db.Ints("SELECT pk_turma FROM turma WHERE fk_directorcurso = @p AND anolectivo = @a", "p", pkProfessor, "a", anoLectivo)
        End Function

        Public Function VerificaProfessorDirectorTurma(pkProfessor As Integer, pkAnoLectivo As Integer) As Boolean
            Return Db.Int("SELECT count(*) FROM turma t JOIN anolectivo a ON a.ano = t.anolectivo AND a.fk_escola = t.fk_escola WHERE t.fk_professordirectorturma = @p AND a.pk_anolectivo = @a", "p", pkProfessor, "a", pkAnoLectivo) > 0
        End Function

        ''' <summary>The non-teaching activities (posts), by key.</summary>
        Public Function Get_ListaActividadesNaoLectivas() As Dictionary(Of Integer, String)
            Return Db.Q("SELECT pk_actividadenaolectiva, descricao FROM actividadenaolectiva ORDER BY descricao").Rows.Cast(Of DataRow)() _
                .ToDictionary(Function(r) Db.I(r, "pk_actividadenaolectiva"), Function(r) Db.Str(r, "descricao"))
        End Function

        ''' <summary>The non-teaching activities that the teachers given hold in the school year.</summary>
        Public Function Get_ListaActividadesNaoLectivas(professores As IEnumerable(Of Integer), anoLectivo As Integer) As Dictionary(Of Integer, String)
            Dim dc As New Dictionary(Of Integer, String)
            For Each r As DataRow In Db.Q("SELECT DISTINCT a.pk_actividadenaolectiva, a.descricao FROM actividadenaolectiva a JOIN professoractividadenaolectiva pa ON pa.fk_actividadenaolectiva = a.pk_actividadenaolectiva " &
                                          "WHERE pa.fk_professor = ANY(@p) AND pa.anolectivo = @a ORDER BY a.descricao", "p", Db.Arr(professores), "a", anoLectivo).Rows
                dc(Db.I(r, "pk_actividadenaolectiva")) = Db.Str(r, "descricao")
            Next
            Return dc
        End Function

        ''' <summary>The teacher of key pkProfessor; Nothing when there is none.</summary>
        Public Shared Function GetProfessor(pkProfessor As Integer) As DTOProfessor
            Dim dt = Db.Q("SELECT pk_professor, nome, nomereduzido, (SELECT min(l.fk_utilizador) FROM ligacaoutilizadorprofessor l WHERE l.fk_professor = professor.pk_professor) AS fk_utilizador, numerocontribuinte, numid FROM professor WHERE pk_professor = @p", "p", pkProfessor)
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            Return New DTOProfessor With {.PK_Professor = Db.I(r, "pk_professor"), .Nome = Db.Str(r, "nome"), .NomeReduzido = Db.Str(r, "nomereduzido"), .FK_Utilizador = Db.I(r, "fk_utilizador"),
                .NumeroContribuinte = Db.Str(r, "numerocontribuinte"), .NumID = Db.Str(r, "numid")}
        End Function

    End Class

    Partial Public Class ProfessorServiceNovoLayout

        ''' <summary>The teacher linked to a user; 0 when the user is no teacher.</summary>
        Public Function DaPKProfessorPeloPKUtilizador(pkUtilizador As Integer) As Integer
            Return Db.Int("SELECT fk_professor FROM ligacaoutilizadorprofessor WHERE fk_utilizador = @u", "u", pkUtilizador)
        End Function

        ''' <summary>
        ''' The teachers of a school (by key and name); with apenasActivos only those that teach in a
        ''' class of the school year.
        ''' </summary>
        Public Function DaListaProfessores(anoLectivo As Integer, idEscola As Integer, apenasActivos As Boolean, incluiInactivos As Boolean) As Dictionary(Of Integer, String)
            Dim dc As New Dictionary(Of Integer, String)
            For Each r As DataRow In Db.Q("SELECT p.pk_professor, p.nome FROM professor p WHERE (p.fk_escola = @e OR p.fk_escola IS NULL) AND (@i OR coalesce(p.activo, TRUE)) " &
                                          "AND (NOT @s OR EXISTS (SELECT 1 FROM ligacaoprofessorturma l JOIN turma t ON t.pk_turma = l.fk_turma WHERE l.fk_professor = p.pk_professor AND t.anolectivo = @a)) ORDER BY p.nome",
                                          "e", idEscola, "i", incluiInactivos, "s", apenasActivos, "a", anoLectivo).Rows
                dc(Db.I(r, "pk_professor")) = Db.Str(r, "nome")
            Next
            Return dc
        End Function

        ''' <summary>The teachers of each subject of a class.</summary>
        Public Function DaListaProfessoresTurma(pkTurma As Integer) As List(Of DTOProfessoresDaDisciplina)
            Return Db.Q("SELECT l.fk_professor, p.nome, l.fk_disciplina, coalesce(d.nome, '') AS disciplina FROM ligacaoprofessorturma l JOIN professor p ON p.pk_professor = l.fk_professor " &
                        "LEFT JOIN disciplina d ON d.pk_disciplina = l.fk_disciplina WHERE l.fk_turma = @t ORDER BY p.nome", "t", pkTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOProfessoresDaDisciplina With {
                    .FK_Professor = Db.I(r, "fk_professor"),
                    .Professor = Db.Str(r, "nome"),
                    .FK_Disciplina = Db.I(r, "fk_disciplina"),
                    .Disciplina = Db.Str(r, "disciplina")}).ToList()
        End Function

    End Class

    ''' <summary>The logos printed on the reports (table logotiposrelatorios).</summary>
    Partial Public Class ImagensService

        Public Function DaLogotiposRelatoriosByte(idEscola As Integer) As DTOLogotiposRelatoriosByte
            Dim dto As New DTOLogotiposRelatoriosByte
            Dim dt = Db.Q("SELECT * FROM logotiposrelatorios WHERE fk_escola = @e", "e", idEscola)
            If dt.Rows.Count = 0 Then Return dto
            Dim r = dt.Rows(0)
            dto.Logotipo_Escola = Db.Bytes(r, "logotipo_escola")
            dto.LogotipoEscola_Posicao = Db.Str(r, "logotipoescola_posicao")
            dto.LogotipoEscolaNaImpressao = Db.B(r, "logotipoescolanaimpressao")
            dto.Logotipo_ME = Db.Bytes(r, "logotipo_me")
            dto.Logotipo_ME_Posicao = Db.Str(r, "logotipo_me_posicao")
            dto.LogotipoMinisterioNaImpressao = Db.B(r, "logotipoministerionaimpressao")
            dto.Logotipo_FundoSocialEuropeu = Db.Bytes(r, "logotipo_fundosocialeuropeu")
            dto.Logotipo_FundoSocialEuropeu_Posicao = Db.Str(r, "logotipo_fundosocialeuropeu_posicao")
            dto.LogotipoFundoSocialEuropeuNaImpressao = Db.B(r, "logotipofundosocialeuropeunaimpressao")
            Return dto
        End Function

    End Class

    ''' <summary>The report buttons: visibility per menu and certified names.</summary>
    Partial Public Class BotaoImpressaoService

        ''' <summary>Visibility of each button of a menu (table botaoimpressaomenu), by button name.</summary>
        Public Function Get_ListOfButtons(codMenu As Integer) As Dictionary(Of String, Boolean)
            Dim dc As New Dictionary(Of String, Boolean)
            For Each r As DataRow In Db.Q("SELECT nomebotao, visivel FROM botaoimpressaomenu WHERE fk_menu = @m", "m", codMenu).Rows
                dc(Db.Str(r, "nomebotao")) = Db.B(r, "visivel")
            Next
            Return dc
        End Function

        ''' <summary>The certified name of a report (table botaoimpressao); "" when it has none.</summary>
        Public Function Get_ButtonCertified(nomeCompleto As String) As String
            Dim o = Db.S("SELECT certificacao FROM botaoimpressao WHERE nomecompleto = @n", "n", nomeCompleto)
            Return If(o Is Nothing, "", CStr(o))
        End Function

    End Class

    Partial Public Class CurriculosService
        ''' <summary>The course of a class; 0 when it has none.</summary>
        Public Function DaPKCursoPelaTurma(pkTurma As Integer) As Integer
            Return Db.Int("SELECT fk_curso FROM turma WHERE pk_turma = @t", "t", pkTurma)
        End Function
    End Class

    ''' <summary>Helpers of the regular teaching.</summary>
    Partial Public Class UtilService

        ''' <summary>The title of the class director for a school year (grade): "Professor(a) Titular" in the 1st cycle and pre-school, "Diretor(a) de Turma" otherwise.</summary>
        Public Shared Function GetDirectorDesignationSemOA(pkAno As Integer) As String
            Dim niveis = New TurmaServiceNovoLayout().VerificaNivelPeloAno(pkAno)
            If niveis(NivelEnsino.PreEscolar) Then Return "Educador(a) Titular"
            If niveis(NivelEnsino.PrimeiroCiclo) Then Return "Professor(a) Titular"
            Return "Diretor(a) de Turma"
        End Function

        Public Shared Function GetDirectorDesignation(pkAno As Integer) As String
            Return "O(A) " & GetDirectorDesignationSemOA(pkAno)
        End Function

        ''' <summary>A number written with "," or "." as decimal mark; 0 when it is no number.</summary>
        Public Shared Function CDouble(valor As Object) As Double
            Return CDouble(valor, 0)
        End Function

        Public Shared Function CDouble(valor As Object, valorSeInvalido As Double) As Double
            If valor Is Nothing OrElse IsDBNull(valor) Then Return valorSeInvalido
            If TypeOf valor Is Double OrElse TypeOf valor Is Integer OrElse TypeOf valor Is Decimal OrElse TypeOf valor Is Single Then Return CDbl(valor)
            Dim s = CStr(valor).Trim().Replace(",", ".")
            Dim d As Double
            If Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
            Return valorSeInvalido
        End Function

        ''' <summary>The names of the teachers given, by key (short names when pedidos).</summary>
        Public Shared Function HashNomesProfessores(pks As IEnumerable(Of Integer), Optional nomeReduzido As Boolean = False) As Dictionary(Of Integer, String)
            Dim dc As New Dictionary(Of Integer, String)
            For Each r As DataRow In Db.Q("SELECT pk_professor, nome, nomereduzido FROM professor WHERE pk_professor = ANY(@p)", "p", Db.Arr(pks)).Rows
                Dim nome = If(nomeReduzido AndAlso Db.Str(r, "nomereduzido") <> "", Db.Str(r, "nomereduzido"), Db.Str(r, "nome"))
                dc(Db.I(r, "pk_professor")) = nome
            Next
            Return dc
        End Function

        Public Shared Function HashNomesProfessores(pks As IEnumerable(Of Object), Optional nomeReduzido As Boolean = False) As Dictionary(Of Integer, String)
            Return HashNomesProfessores(pks.Where(Function(x) x IsNot Nothing AndAlso Not IsDBNull(x)).Select(Function(x) CInt(x)), nomeReduzido)
        End Function

        ''' <summary>The descriptions of the levels given, by key, in teaching order.</summary>
        Public Shared Function HashNivelEnsinoOrdered(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Dim dc As New Dictionary(Of Integer, String)
            For Each r As DataRow In Db.Q("SELECT pk_nivelensino, descricao FROM nivelensino WHERE pk_nivelensino = ANY(@p) ORDER BY ordem, pk_nivelensino", "p", Db.Arr(pks)).Rows
                dc(Db.I(r, "pk_nivelensino")) = Db.Str(r, "descricao")
            Next
            Return dc
        End Function

        ''' <summary>The enrolment situations given (description and abbreviation), by key.</summary>
        Public Shared Function HashSituacao(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DTOSituacaoMatricula)
            Dim dc As New Dictionary(Of Integer, DTOSituacaoMatricula)
            For Each r As DataRow In Db.Q("SELECT pk_situacaodamatricula, descricao, abreviatura FROM situacaodamatricula WHERE pk_situacaodamatricula = ANY(@p)", "p", Db.Arr(pks)).Rows
                dc(Db.I(r, "pk_situacaodamatricula")) = New DTOSituacaoMatricula With {.Id = Db.I(r, "pk_situacaodamatricula"), .Descricao = Db.Str(r, "descricao"), .Abreviatura = Db.Str(r, "abreviatura")}
            Next
            Return dc
        End Function

        ''' <summary>The keys of the levels given (the level itself is its key in nivelensino).</summary>
        Public Function GetPKsNiveisEnsino(niveis As NivelEnsino) As List(Of Integer)
            Return Db.Ints("SELECT pk_nivelensino FROM nivelensino WHERE pk_nivelensino = @n", "n", CInt(niveis))
        End Function

        ''' <summary>
        ''' True when the grades of the term can still be corrected: the term's grade sheet is
        ''' published (temPauta) and the class's evaluation of that term is not locked.
        ''' </summary>
        Public Function RetificacaoAverbamentosDisponivel(pkTurma As Integer, periodo As Integer, temPauta As Boolean) As Boolean
            If Not temPauta Then Return False
            Dim o = Db.S("SELECT bloqueada FROM retificacaoaverbamentos WHERE fk_turma = @t AND periodo = @p", "t", pkTurma, "p", periodo)
            Return o Is Nothing OrElse Not CBool(o)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Configuracao

    ''' <summary>The general settings of a school (table configuracaoescola).</summary>
    Partial Public Class Escola

        ''' <summary>The general settings of a school.</summary>
        Partial Public Class DTOConfiguracao
            Public Property UtilizadoresPodemEditarEmail As Boolean
            Public Property DTPodeJustificarFaltasTodosPeriodos As Boolean
            Public Property CalculaContagemPelasHoras As Boolean
        End Class

        Public Function Listar(idEscola As Integer) As DTOConfiguracao
            Dim dto As New DTOConfiguracao
            Dim dt = Db.Q("SELECT utilizadorespodemeditaremail, dtpodejustificarfaltastodosperiodos, calculacontagempelashoras FROM configuracaoescola WHERE fk_escola = @e", "e", idEscola)
            If dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                dto.UtilizadoresPodemEditarEmail = Db.B(r, "utilizadorespodemeditaremail")
                dto.DTPodeJustificarFaltasTodosPeriodos = Db.B(r, "dtpodejustificarfaltastodosperiodos")
                dto.CalculaContagemPelasHoras = Db.B(r, "calculacontagempelashoras")
            End If
            Return dto
        End Function
    End Class

End Namespace
