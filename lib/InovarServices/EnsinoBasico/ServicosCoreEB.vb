Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    Partial Public Class ApoiosService

        ''' <summary>A support season with the dates it covers and the classic period (1 to 3) it starts in.</summary>
        Partial Public Class EpocaAnoLetivoPeriodoDatas
            Public Property IdEpoca As Integer
            Public Property DataInicio As Date
            Public Property DataTermo As Date
            Public Property Periodo As Integer
        End Class

        ''' <summary>The support seasons of the school year (table epocaapoio), by start date.</summary>
        Public Function CarregaListaDtoEpocas(anoLetivo As Integer) As List(Of DtoEpocas)
            Return Db.Q("SELECT pk_epocaapoio, coalesce(designacao, '') AS designacao, datainicio, datatermo, coalesce(activa, false) AS activa FROM epocaapoio " &
                        "WHERE anolectivo = @a ORDER BY datainicio, pk_epocaapoio", "a", anoLetivo).Rows.Cast(Of DataRow)().Select(Function(r) New DtoEpocas With {
                            .PK_Epoca = Db.I(r, "pk_epocaapoio"), .Descricao = Db.Str(r, "designacao"), .Data = Db.D(r, "datainicio"),
                            .DataTermo = Db.DN(r, "datatermo"), .Estado = Db.B(r, "activa")}).ToList()
        End Function

        ''' <summary>
        ''' The dates of a season of the year: from its start to its end, or when it has none to the
        ''' day before the next season (the end of the school year for the last one); Nothing when
        ''' the season is not of that year.
        ''' </summary>
        Public Function GetPeriodoComDatasFromEpoca(idEpoca As Integer, anoLetivo As Integer, dataInicioEpoca As Date) As EpocaAnoLetivoPeriodoDatas
            Dim epocas = CarregaListaDtoEpocas(anoLetivo)
            Dim i = epocas.FindIndex(Function(e) e.PK_Epoca = idEpoca)
            If i < 0 Then Return Nothing
            Dim e0 = epocas(i)
            Dim inicio = If(dataInicioEpoca <> Date.MinValue, dataInicioEpoca, e0.Data)
            Dim ano = Db.Q("SELECT p1datainicio, p2datainicio, p3datainicio, p3datafim FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo LIMIT 1", "a", anoLetivo)
            Dim r = If(ano.Rows.Count > 0, ano.Rows(0), Nothing)
            Dim termo As Date
            If e0.DataTermo.HasValue Then
                termo = e0.DataTermo.Value
            ElseIf i + 1 < epocas.Count AndAlso epocas(i + 1).Data <> Date.MinValue Then
                termo = epocas(i + 1).Data.Date.AddDays(-1)
            ElseIf r IsNot Nothing AndAlso Db.D(r, "p3datafim") <> Date.MinValue Then
                termo = Db.D(r, "p3datafim")
            Else
                termo = New Date(anoLetivo + 1, 7, 31)
            End If
            Dim periodo = 1
            If r IsNot Nothing Then
                If Db.D(r, "p3datainicio") <> Date.MinValue AndAlso inicio.Date >= Db.D(r, "p3datainicio").Date Then
                    periodo = 3
                ElseIf Db.D(r, "p2datainicio") <> Date.MinValue AndAlso inicio.Date >= Db.D(r, "p2datainicio").Date Then
                    periodo = 2
                End If
            End If
            Return New EpocaAnoLetivoPeriodoDatas With {.IdEpoca = idEpoca, .DataInicio = inicio, .DataTermo = termo, .Periodo = periodo}
        End Function

    End Class

    Partial Public Class ParametroAvaliacaoService

        ''' <summary>
        ''' The evaluation parameters of the subjects offered to the enrolment's class in its year
        ''' (of one subject, one area and one kind when those are not 0), with the grade of the
        ''' enrolment in the period (interim grades when isIntercalar) and the grade's description.
        ''' </summary>
        Public Function DaListaParametrosPossiveisMatricula(isIntercalar As Boolean, pkMatricula As Integer, pkDisciplina As Integer, pkArea As Integer,
                                                            tipo As ParametroAvaliacao.TipoParametro, periodo As Integer) As List(Of ParametroAvaliacao.DTOParametroAvaliacaoNota)
            Return Db.Q("SELECT pcd.pk_parametrocurriculodisciplina, coalesce(pcd.parametro, '') AS parametro, coalesce(ap.nota, '') AS nota, " &
                        "coalesce((SELECT ta.descricao FROM tipoavaliacao ta WHERE ta.valor = ap.nota AND (ta.fk_escola = t.fk_escola OR ta.fk_escola IS NULL) " &
                        "ORDER BY ta.fk_escola NULLS LAST, ta.ordem LIMIT 1), ap.nota, '') AS notadescricao, d.pk_disciplina, coalesce(nullif(d.nomeextenso, ''), d.nome, '') AS disciplina, " &
                        "coalesce(a.nome, '') AS area FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma JOIN ofertacurricular oc ON oc.fk_turma = m.fk_turma " &
                        "JOIN parametrocurriculodisciplina pcd ON pcd.fk_matrizcurricular = oc.fk_matrizcurricular JOIN matrizcurricular mc ON mc.pk_matrizcurricular = pcd.fk_matrizcurricular " &
                        "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina LEFT JOIN areaparametrocurriculodisciplina a ON a.pk_areaparametrocurriculodisciplina = pcd.fk_areaparametrocurriculodisciplina " &
                        "LEFT JOIN avaliacaoparametro ap ON ap.fk_matricula = m.pk_matricula AND ap.fk_parametrocurriculodisciplina = pcd.pk_parametrocurriculodisciplina " &
                        "AND ap.periodo = @p AND coalesce(ap.intercalar, false) = @i " &
                        "WHERE m.pk_matricula = @m AND (pcd.anolectivo IS NULL OR pcd.anolectivo = t.anolectivo) AND (@d = 0 OR d.pk_disciplina = @d) " &
                        "AND (@ar = 0 OR pcd.fk_areaparametrocurriculodisciplina = @ar) AND (@tp = 0 OR pcd.tipo = @tp) ORDER BY mc.ordem, d.pk_disciplina, a.ordem, pcd.ordem, pcd.pk_parametrocurriculodisciplina",
                        "p", periodo, "i", isIntercalar, "m", pkMatricula, "d", pkDisciplina, "ar", pkArea, "tp", CInt(tipo)).Rows.Cast(Of DataRow)().Select(
                Function(r) New ParametroAvaliacao.DTOParametroAvaliacaoNota With {
                    .PK_Parametro = Db.I(r, "pk_parametrocurriculodisciplina"), .Parametro = Db.Str(r, "parametro"), .Nota = Db.Str(r, "nota"),
                    .NotaDescricao = Db.Str(r, "notadescricao"), .PK_Disciplina = Db.I(r, "pk_disciplina"), .Disciplina = Db.Str(r, "disciplina"), .Area = Db.Str(r, "area")}).ToList()
        End Function

    End Class

    Partial Public Class ParametroAvaliacaoService

        ''' <summary>The same list with the grades of the period itself (not the interim ones).</summary>
        Public Function DaListaParametrosPossiveisMatricula(pkMatricula As Integer, pkDisciplina As Integer, pkArea As Integer,
                                                            tipo As ParametroAvaliacao.TipoParametro, periodo As Integer) As List(Of ParametroAvaliacao.DTOParametroAvaliacaoNota)
            Return DaListaParametrosPossiveisMatricula(False, pkMatricula, pkDisciplina, pkArea, tipo, periodo)
        End Function

    End Class

    Partial Public Class ImagensServiceNovoLayout

        ''' <summary>
        ''' The report logos for a class: the footer (Rodape) holds the school's European Social
        ''' Fund logo for a class financed by POPH, and nothing for any other class.
        ''' </summary>
        Public Shared Function CheckLogotiposTurmaFinanciadaPOPH(logos As DataTable, idTurma As Integer, idEscola As Integer) As DataTable
            Dim t = Impressao.Helper.TabelaLogotipos(logos)
            If Not t.Columns.Contains("Rodape") Then t.Columns.Add("Rodape", GetType(Byte()))
            Dim financiada = Db.S("SELECT coalesce(financiadapoph, false) FROM turma WHERE pk_turma = @t", "t", idTurma)
            Dim fse = New ImagensService().DaLogotiposRelatoriosByte(idEscola).Logotipo_FundoSocialEuropeu
            If financiada IsNot Nothing AndAlso CBool(financiada) AndAlso fse IsNot Nothing AndAlso fse.Length > 0 Then
                t.Rows(0)("Rodape") = fse
            Else
                t.Rows(0)("Rodape") = DBNull.Value
            End If
            t.AcceptChanges()
            Return t
        End Function

    End Class

    Partial Public Class HorariosService

        ''' <summary>The school's limits for writing summaries: maximum days and minutes after the lesson.</summary>
        Private Shared Function Limites(pkTurma As Integer) As Tuple(Of Integer, Integer)
            Dim dt = Db.Q("SELECT coalesce(c.numeromaximodiasparafazersumario, 0) AS dias, coalesce(c.numeromaximominutosparafazersumario, 0) AS minutos FROM configuracao c " &
                          "WHERE c.fk_escola = (SELECT fk_escola FROM turma WHERE pk_turma = @t) OR c.fk_escola IS NULL OR @t = 0 ORDER BY c.fk_escola NULLS LAST LIMIT 1", "t", pkTurma)
            If dt.Rows.Count = 0 Then Return Tuple.Create(0, 0)
            Return Tuple.Create(Db.I(dt.Rows(0), "dias"), Db.I(dt.Rows(0), "minutos"))
        End Function

        ''' <summary>The three periods of the regular school year (days outside them are holidays).</summary>
        Private Shared Function PeriodosDoAno(anoLectivo As Integer) As List(Of Tuple(Of Date, Date))
            Dim l As New List(Of Tuple(Of Date, Date))
            Dim dt = Db.Q("SELECT p1datainicio, p1datafim, p2datainicio, p2datafim, p3datainicio, p3datafim FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo LIMIT 1", "a", anoLectivo)
            If dt.Rows.Count = 0 Then Return l
            For p As Integer = 1 To 3
                Dim i = Db.D(dt.Rows(0), "p" & p & "datainicio"), f = Db.D(dt.Rows(0), "p" & p & "datafim")
                If i <> Date.MinValue AndAlso f <> Date.MinValue Then l.Add(Tuple.Create(i.Date, f.Date))
            Next
            Return l
        End Function

        ''' <summary>A week day that falls inside a period of the school year (any week day when the year has no dates).</summary>
        Private Shared Function EDiaUtil(d As Date, periodos As List(Of Tuple(Of Date, Date))) As Boolean
            If d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday Then Return False
            Return periodos.Count = 0 OrElse periodos.Any(Function(p) d.Date >= p.Item1 AndAlso d.Date <= p.Item2)
        End Function

        ''' <summary>The date moved by a number of working days (backwards when negative), keeping the time of day.</summary>
        Private Shared Function SomaDiasUteis(d As Date, dias As Integer, periodos As List(Of Tuple(Of Date, Date))) As Date
            Dim passo = Math.Sign(dias), falta = Math.Abs(dias), r = d
            Dim limite = 0
            While falta > 0 AndAlso limite < 3660
                r = r.AddDays(passo)
                limite += 1
                If EDiaUtil(r, periodos) Then falta -= 1
            End While
            Return r
        End Function

        ''' <summary>
        ''' The window around the date given: from it moved by minutosInicio minutes and diasInicio
        ''' working days, to it moved by minutosFim minutes and diasFim working days (working days:
        ''' week days inside the periods of the school year).
        ''' </summary>
        Public Sub UpdateDatasMinMaxParaFazerSumarioSoDiasUteis(ByRef datamin As Date, ByRef datamax As Date, data As Date, anoLectivo As Integer,
                                                                 minutosInicio As Integer, diasInicio As Integer, minutosFim As Integer, diasFim As Integer)
            Dim periodos = PeriodosDoAno(anoLectivo)
            datamin = SomaDiasUteis(data.AddMinutes(minutosInicio), diasInicio, periodos)
            datamax = SomaDiasUteis(data.AddMinutes(minutosFim), diasFim, periodos)
        End Sub

        ''' <summary>
        ''' Narrows the window (datamin, datamax) in which the summary of the class's lesson of that
        ''' date (of the subject, when not 0) may be written: it opens at the lesson's start when
        ''' punctuality may be recorded, otherwise at its end (an edit: on the lesson's day), and
        ''' closes the school's maximum minutes and days after the lesson's end (working days when
        ''' soDiasUteis). Without limits in the school's settings the window is kept.
        ''' </summary>
        Public Sub GetDatasMinMaxParaFazerSumarioNormal(ByRef datamin As Date, ByRef datamax As Date, data As Date, anoLectivo As Integer, edicao As Boolean,
                                                        pkTurma As Integer, pkDisciplina As Integer, pontualidadePermitida As Boolean, soDiasUteis As Boolean)
            Dim lim = Limites(pkTurma)
            If lim.Item1 = 0 AndAlso lim.Item2 = 0 Then Return
            Dim dia = If(data.DayOfWeek = DayOfWeek.Sunday, 7, CInt(data.DayOfWeek))
            Dim aulas = Db.Q("SELECT coalesce(horainicio, '') AS horainicio, coalesce(horatermo, '') AS horatermo FROM horario WHERE fk_turma = @t AND (@d = 0 OR fk_disciplina = @d) AND extract(isodow from dia) = @s ORDER BY horainicio",
                             "t", pkTurma, "d", pkDisciplina, "s", dia).Rows.Cast(Of DataRow)().ToList()
            Dim hora = Function(s As String) As TimeSpan?
                           Dim ts As TimeSpan
                           If TimeSpan.TryParse(s, ts) Then Return ts
                           Return Nothing
                       End Function
            Dim inicioAula = data, fimAula = data
            Dim aula = aulas.FirstOrDefault(Function(a) hora(Db.Str(a, "horainicio")).HasValue AndAlso hora(Db.Str(a, "horainicio")).Value <= data.TimeOfDay AndAlso
                                                         (Not hora(Db.Str(a, "horatermo")).HasValue OrElse data.TimeOfDay < hora(Db.Str(a, "horatermo")).Value))
            If aula Is Nothing Then aula = aulas.FirstOrDefault()
            If aula IsNot Nothing Then
                Dim hi = hora(Db.Str(aula, "horainicio")), ht = hora(Db.Str(aula, "horatermo"))
                If hi.HasValue Then inicioAula = data.Date.Add(hi.Value)
                fimAula = If(ht.HasValue, data.Date.Add(ht.Value), inicioAula)
            End If
            Dim abre = If(edicao, data.Date, If(pontualidadePermitida, inicioAula, fimAula))
            Dim fecha = fimAula.AddMinutes(lim.Item2)
            fecha = If(soDiasUteis, SomaDiasUteis(fecha, lim.Item1, PeriodosDoAno(anoLectivo)), fecha.AddDays(lim.Item1))
            If abre > datamin Then datamin = abre
            If fecha < datamax Then datamax = fecha
        End Sub

    End Class

    Partial Public Class AnoLectivoServiceNovoLayout

        ''' <summary>The key of the active school year of a school; 0 when none is active.</summary>
        Public Function DaAnoLectivoActivo(pkEscola As Integer) As Integer
            Return New AnoLectivoService().DaPKAnoLectivoActivo(pkEscola)
        End Function

    End Class

    Partial Public Class DocenteService

        ''' <summary>Removes the links between users and teachers of the teacher or of the user given (a 0 key is ignored).</summary>
        Public Sub ApagaLigacaoPeloUtilizadorOuProfessor(pkProfessor As Integer, pkUtilizador As Integer)
            Db.X("DELETE FROM ligacaoutilizadorprofessor WHERE (@p <> 0 AND fk_professor = @p) OR (@u <> 0 AND fk_utilizador = @u)", "p", pkProfessor, "u", pkUtilizador)
        End Sub

    End Class

    Partial Public Class SumariosService

        ''' <summary>True when the address is the one given, starts with a prefix ending in ".", or is inside a range "a.b.c.d/n".</summary>
        Private Shared Function IPCorresponde(ip As String, regra As String) As Boolean
            regra = regra.Trim()
            If regra = "" Then Return False
            If regra.Contains("/") Then
                Dim partes = regra.Split("/"c)
                Dim rede As System.Net.IPAddress = Nothing, endereco As System.Net.IPAddress = Nothing, bits As Integer
                If Not System.Net.IPAddress.TryParse(partes(0), rede) OrElse Not System.Net.IPAddress.TryParse(ip, endereco) OrElse Not Integer.TryParse(partes(1), bits) Then Return False
                Dim a = rede.GetAddressBytes(), b = endereco.GetAddressBytes()
                If a.Length <> b.Length Then Return False
                For i As Integer = 0 To a.Length - 1
                    Dim n = Math.Max(0, Math.Min(8, bits - i * 8))
                    Dim mascara = CByte((&HFF << (8 - n)) And &HFF)
                    If (a(i) And mascara) <> (b(i) And mascara) Then Return False
                Next
                Return True
            End If
            If regra.EndsWith(".") Then Return ip.StartsWith(regra)
            Return String.Equals(ip, regra, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Whether summaries of the class may be written from the address given: yes when neither
        ''' the school nor the class restricts the addresses (table ipautorizadosumario), otherwise
        ''' only from an address that one of their rules allows.
        ''' </summary>
        Public Shared Function VerificaSeIPValido(pkTurma As Integer, ip As String, idEscola As Integer) As ValidationResult
            Dim regras = Db.Q("SELECT ip FROM ipautorizadosumario WHERE (fk_escola = @e OR fk_escola IS NULL) AND (fk_turma IS NULL OR fk_turma = @t)", "e", idEscola, "t", pkTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "ip")).Where(Function(x) x.Trim() <> "").ToList()
            If regras.Count = 0 Then Return ValidationResult.ValidResult()
            Dim endereco = If(ip, "").Trim()
            If regras.Any(Function(rg) IPCorresponde(endereco, rg)) Then Return ValidationResult.ValidResult()
            Return ValidationResult.NotValidResult(String.Format("Os sumários desta turma só podem ser registados a partir dos computadores autorizados da escola (endereço {0}).", endereco))
        End Function

    End Class

    Partial Public Class BotaoImpressaoService

        ''' <summary>Saves the visibility of each button in its menu, with who changed it and from where.</summary>
        Public Sub Save_ButtonsVisibility(lista As List(Of DTOBotaImpressaoVisibilidade), utilizador As String, ip As String)
            For Each bt In If(lista, New List(Of DTOBotaImpressaoVisibilidade))
                If Db.X("UPDATE botaoimpressaomenu SET visivel = @v, utilizador = @u, ip = @ip, datamodificacao = now() WHERE fk_menu = @m AND nomebotao = @n",
                        "v", bt.Visivel, "u", utilizador, "ip", ip, "m", bt.Cod_Menu, "n", bt.FullName) = 0 Then
                    Db.X("INSERT INTO botaoimpressaomenu (fk_menu, nomebotao, visivel, utilizador, ip, datamodificacao) VALUES (@m, @n, @v, @u, @ip, now())",
                         "m", bt.Cod_Menu, "n", bt.FullName, "v", bt.Visivel, "u", utilizador, "ip", ip)
                End If
            Next
        End Sub

        ''' <summary>Saves the certified name of each report (by its full name).</summary>
        Public Sub Save_ButtonCertifiedDescription(certificacoes As Dictionary(Of String, String), utilizador As String, ip As String)
            For Each kv In If(certificacoes, New Dictionary(Of String, String))
                If Db.X("UPDATE botaoimpressao SET certificacao = @c, utilizador = @u, ip = @ip, datamodificacao = now() WHERE nomecompleto = @n",
                        "c", kv.Value, "u", utilizador, "ip", ip, "n", kv.Key) = 0 Then
                    Db.X("INSERT INTO botaoimpressao (nomecompleto, certificacao, utilizador, ip, datamodificacao) VALUES (@n, @c, @u, @ip, now())",
                         "n", kv.Key, "c", kv.Value, "u", utilizador, "ip", ip)
                End If
            Next
        End Sub

    End Class

    Partial Public Class TurmaService

        ''' <summary>
        ''' The subjects of a class's timetable per shift, with the active teacher of each: columns
        ''' IDDisciplina, Chave ("subject#shift#option group"), NumeroTurno, Abreviatura (subject and
        ''' shift), IDProfessor, NomeProfessor, Activo, Turno, Fk_GrupoOpcaoDisciplinar; the rows of a
        ''' subject are adjacent.
        ''' </summary>
        Public Function DaListaDisciplinasTurmaComTurnosProfActivos(pkTurma As Integer) As DataTable
            Dim dt As New DataTable("Disciplinas")
            dt.Columns.Add("IDDisciplina", GetType(Integer))
            dt.Columns.Add("Chave", GetType(String))
            dt.Columns.Add("NumeroTurno", GetType(Integer))
            dt.Columns.Add("Abreviatura", GetType(String))
            dt.Columns.Add("IDProfessor", GetType(Integer))
            dt.Columns.Add("NomeProfessor", GetType(String))
            dt.Columns.Add("Activo", GetType(Integer))
            dt.Columns.Add("Turno", GetType(String))
            dt.Columns.Add("Fk_GrupoOpcaoDisciplinar", GetType(Integer))
            For Each r As DataRow In Db.Q("SELECT DISTINCT h.fk_disciplina, coalesce(h.numeroturno, 0) AS numeroturno, coalesce(h.fk_grupoopcaodisciplinar, 0) AS grupo, " &
                                          "coalesce(h.fk_professor, 0) AS fk_professor, coalesce(p.nome, '') AS professor, coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, d.nome, '') AS disciplina " &
                                          "FROM horario h JOIN disciplina d ON d.pk_disciplina = h.fk_disciplina LEFT JOIN professor p ON p.pk_professor = h.fk_professor " &
                                          "WHERE h.fk_turma = @t AND h.fk_disciplina IS NOT NULL AND (p.pk_professor IS NULL OR coalesce(p.activo, true)) " &
                                          "ORDER BY h.fk_disciplina, 3, 2, 5", "t", pkTurma).Rows
                Dim idD = Db.I(r, "fk_disciplina"), turno = Db.I(r, "numeroturno"), grupo = Db.I(r, "grupo")
                Dim nome = Db.Str(r, "disciplina") & If(turno > 0, " (Turno " & turno & ")", "")
                dt.Rows.Add(idD, idD & "#" & turno & "#" & grupo, turno, nome, Db.I(r, "fk_professor"), Db.Str(r, "professor"), 1, turno.ToString(), grupo)
            Next
            dt.AcceptChanges()
            Return dt
        End Function

    End Class

    Partial Public Class UtilService

        ''' <summary>The user and address as the records keep them ("user (ip)"), cut to the column's length.</summary>
        Public Shared Function BuildBySubSonic(utilizador As String, ip As String, tamanhoMaximo As Integer) As String
            Dim s = If(utilizador, "").Trim()
            If Not String.IsNullOrWhiteSpace(ip) Then s &= " (" & ip.Trim() & ")"
            If tamanhoMaximo > 0 AndAlso s.Length > tamanhoMaximo Then s = s.Substring(0, tamanhoMaximo)
            Return s
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.ParametroAvaliacao

    ''' <summary>The kinds of evaluation parameters (Nenhum: any kind).</summary>
    Public Enum TipoParametro
        Nenhum = 0
    End Enum

    Partial Public Class DTOParametroAvaliacaoNota
        Public Property PK_Parametro As Integer
        Public Property Parametro As String = ""
        Public Property Nota As String = ""
        ''' <summary>The description of the grade (the grade itself when the scale does not describe it).</summary>
        Public Property NotaDescricao As String = ""
        Public Property PK_Disciplina As Integer
        Public Property Disciplina As String = ""
        Public Property Area As String = ""
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Impressao

    Partial Public Class Helper

        ''' <summary>An image value as the bytes a report image field takes (Nothing when it has none).</summary>
        Private Shared Function Bytes(valor As Object) As Object
            If valor Is Nothing OrElse IsDBNull(valor) Then Return DBNull.Value
            If TypeOf valor Is Byte() Then Return If(DirectCast(valor, Byte()).Length = 0, CObj(DBNull.Value), valor)
            If TypeOf valor Is System.Drawing.Image Then
                Using ms As New IO.MemoryStream()
                    DirectCast(valor, System.Drawing.Image).Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                    Return ms.ToArray()
                End Using
            End If
            If TypeOf valor Is String Then
                Dim s = CStr(valor).Trim()
                If s = "" Then Return DBNull.Value
                If IO.File.Exists(s) Then Return IO.File.ReadAllBytes(s)
                Try
                    Return Convert.FromBase64String(s)
                Catch ex As FormatException
                    Return DBNull.Value
                End Try
            End If
            Return DBNull.Value
        End Function

        ''' <summary>
        ''' A copy of a logo table (the application's: SecretariaRegional, EscolaDireita,
        ''' EscolaEsquerda, EscolaCentro, Rodape, Esquerda, Centro, Direita) with one row and every
        ''' column of bytes; without a table, the columns Esquerda, Centro, Direita and Rodape, empty.
        ''' </summary>
        Friend Shared Function TabelaLogotipos(logos As DataTable) As DataTable
            Dim t As New DataTable(If(logos Is Nothing OrElse String.IsNullOrEmpty(logos.TableName), "Logotipos", logos.TableName))
            Dim colunas = If(logos Is Nothing OrElse logos.Columns.Count = 0, {"Esquerda", "Centro", "Direita", "Rodape"},
                             logos.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToArray())
            For Each c In colunas
                t.Columns.Add(c, GetType(Byte()))
            Next
            Dim r = t.NewRow()
            If logos IsNot Nothing AndAlso logos.Rows.Count > 0 Then
                For Each c In colunas
                    r(c) = Bytes(logos.Rows(0)(c))
                Next
            End If
            t.Rows.Add(r)
            t.AcceptChanges()
            Return t
        End Function

        ''' <summary>
        ''' The logos as the report's header table takes them: one row of images as bytes (images
        ''' and files or base-64 texts turned into bytes, empty ones into nulls), the table named
        ''' after the report's first table.
        ''' </summary>
        Public Shared Function AjustaLogotiposAoRelatorio(relatorio As CrystalDecisions.CrystalReports.Engine.ReportDocument, logos As DataTable) As DataTable
            Dim t = TabelaLogotipos(logos)
            If relatorio IsNot Nothing AndAlso relatorio.Database.Tables.Count > 0 AndAlso relatorio.Database.Tables(0).Name <> "" Then t.TableName = relatorio.Database.Tables(0).Name
            Return t
        End Function

    End Class

    Partial Public Class Sub_ParametroAvaliacao

        ''' <summary>The evaluation parameters of the enrolment's subjects with its grades in the period: Disciplina, Area, Parametro, Nota, NotaDescricao.</summary>
        Public Function Listar(pkMatricula As Integer, periodo As Integer) As DataTable
            Dim dt As New DataTable("ParametroAvaliacao")
            For Each c In {"Disciplina", "Area", "Parametro", "Nota", "NotaDescricao"}
                dt.Columns.Add(c, GetType(String))
            Next
            For Each p In New ParametroAvaliacaoService().DaListaParametrosPossiveisMatricula(False, pkMatricula, 0, 0, ParametroAvaliacao.TipoParametro.Nenhum, periodo)
                dt.Rows.Add(p.Disciplina, p.Area, p.Parametro, p.Nota, p.NotaDescricao)
            Next
            Return dt
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Vocacional

    ''' <summary>A module of a subject of a vocational curricular matrix.</summary>
    Partial Public Class DTOModuloVocacional
        Public Property Pk_MatrizModuloVocacional As Integer
        Public Property Numero As Integer
        Public Property Cod As String = ""
        Public Property Descricao As String = ""
    End Class

    Partial Public Class CursoService

        ''' <summary>
        ''' The modules (table modulomatrizcurricular) of a subject offered to the class (of the
        ''' option group given, when not 0); only those of the class's year unless todosOsAnos.
        ''' </summary>
        Public Function ListarModulosDaMatriz(pkDisciplina As Integer, pkTurma As Integer, pkGrupoOpcaoDisciplinar As Integer, todosOsAnos As Boolean) As List(Of DTOModuloVocacional)
            Return Db.Q("SELECT DISTINCT mm.pk_modulomatrizcurricular, coalesce(mm.numero, 0) AS numero, coalesce(mm.cod, '') AS cod, coalesce(mm.designacao, '') AS designacao " &
                        "FROM modulomatrizcurricular mm JOIN matrizcurricular mc ON mc.pk_matrizcurricular = mm.fk_matrizcurricular " &
                        "JOIN ofertacurricular oc ON oc.fk_matrizcurricular = mc.pk_matrizcurricular JOIN turma t ON t.pk_turma = oc.fk_turma " &
                        "WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d AND (@g = 0 OR mc.fk_grupoopcaodisciplinar = @g) " &
                        "AND (@todos OR mm.ano IS NULL OR mm.ano = t.fk_ano) ORDER BY 2, 1",
                        "t", pkTurma, "d", pkDisciplina, "g", pkGrupoOpcaoDisciplinar, "todos", todosOsAnos).Rows.Cast(Of DataRow)().Select(Function(r) New DTOModuloVocacional With {
                            .Pk_MatrizModuloVocacional = Db.I(r, "pk_modulomatrizcurricular"), .Numero = Db.I(r, "numero"), .Cod = Db.Str(r, "cod"), .Descricao = Db.Str(r, "designacao")}).ToList()
        End Function

    End Class

    Partial Public Class MatriculaService

        ''' <summary>The days on which students of the class were evaluated in the module (table avaliacaomodulovocacional), in order.</summary>
        Public Function ListarDatasDeAvaliacaoAoModuloDaTurma(pkModulo As Integer, pkTurma As Integer) As List(Of Date)
            Return Db.Q("SELECT DISTINCT a.data::date AS data FROM avaliacaomodulovocacional a JOIN matricula m ON m.pk_matricula = a.fk_matricula " &
                        "WHERE a.fk_modulomatrizcurricular = @mo AND m.fk_turma = @t AND a.data IS NOT NULL ORDER BY 1", "mo", pkModulo, "t", pkTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) Db.D(r, "data")).ToList()
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    ''' <summary>A situation of an enrolment: its description and abbreviation.</summary>
    Partial Public Class DTOSituacaoMatricula
        Public Property Id As Integer
        Public Property Descricao As String = ""
        Public Property Abreviatura As String = ""

        Public Overrides Function ToString() As String
            Return Descricao
        End Function
    End Class

End Namespace

Namespace InovarProfissionalDAL.DAL

    ''' <summary>Absences of the students of the professional courses.</summary>
    Partial Public Class FaltasService
    End Class

End Namespace
