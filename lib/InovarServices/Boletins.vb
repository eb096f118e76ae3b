Imports InovarServices.EnsinoBasico.Impressao

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>
    ''' The re-enrolment bulletin (boletim de renovação de matrícula): per pupil (the pupils given,
    ''' else every pupil of the class) his identification, address and guardian, the class and
    ''' year, and, when asked, the subjects of his enrolment with the grade of the latest term.
    ''' </summary>
    Public Class AO19

        Public Class Input
            Public Property Id As String = ""
            ''' <summary>
            ''' Left empty, Gera takes every enrolment of TurmaId. When it holds pupils, TurmaId 0
            ''' takes their enrolments in any class, and one row comes out per enrolment.
            ''' </summary>
            Public Property AlunosId As New List(Of Integer)
            Public Property TurmaId As Integer
            ''' <summary>
            ''' When true, the report's title is "Boletim de matrícula" instead of the re-enrolment
            ''' title.
            ''' </summary>
            Public Property BoletimNoTitulo As Boolean
            Public Property Comentario As String = ""
            Public Property ContentType As InovarMais.Core.Shared.DownloadContentType = InovarMais.Core.Shared.DownloadContentType.PDF
            ''' <summary>
            ''' Adds one to the AnoLetivo column, so a class of school year 2023 prints 2024.
            ''' </summary>
            Public Property MostraAnoSeguinte As Boolean
            Public Property TextoRodape As String = ""
            Public Property TituloTextoRodape As String = ""
            Public Property MudancaEscola As Boolean
            ''' <summary>
            ''' When true, Gera gets comDisciplinas False and the Disciplinas table is left out
            ''' entirely.
            ''' </summary>
            Public Property ApenasDadosDoAlunoEEncEdc As Boolean
        End Class

        Public Function Print(input As Input) As Byte()
            ' comNotas is always passed as False here, so the SQL CASE makes the Nota column an
            ' empty string on every subject row.
            Return Boletim.Gera(input.Id, input.TurmaId, input.AlunosId, input.BoletimNoTitulo, input.Comentario, input.TextoRodape, input.TituloTextoRodape,
                                Not input.ApenasDadosDoAlunoEEncEdc, False, input.ContentType, input.MostraAnoSeguinte)
        End Function

    End Class

    ''' <summary>Building the re-enrolment bulletins of AO19 (basic) and S12 (secondary).</summary>
    Friend Module Boletim

        ''' <summary>
        ''' Builds one report for all the pupils. The Alunos query runs first, and its IdMatricula
        ''' values are the only input of the Disciplinas query. The finished report is then exported
        ''' in the format given.
        ''' </summary>
        Friend Function Gera(id As String, idTurma As Integer, idsAlunos As List(Of Integer), boletimNoTitulo As Boolean, comentario As String, textoRodape As String,
                             tituloRodape As String, comDisciplinas As Boolean, comNotas As Boolean, formato As InovarMais.Core.Shared.DownloadContentType,
                             anoSeguinte As Boolean) As Byte()
            ' An empty @a selects the whole class. A non-empty @a selects those pupils, limited to
            ' the class unless @t is 0. A missing class number becomes 0, so unnumbered pupils
            ' sort first, then by name. ContactoEE uses the mobile number, else the landline.
            Dim alunos = Db.Q("SELECT m.pk_matricula AS ""IdMatricula"", m.fk_aluno AS ""IdAluno"", coalesce(m.numero, 0) AS ""Numero"", coalesce(i.numeroprocesso, 0) AS ""Processo"", " &
                              "coalesce(i.nome, '') AS ""Nome"", i.nascimento AS ""DataNascimento"", coalesce(i.residencia, '') AS ""Morada"", " &
                              "coalesce(e.nome, '') AS ""EncarregadoEducacao"", coalesce(e.telemovel, e.telefone, '') AS ""ContactoEE"", coalesce(t.designacao, '') AS ""Turma"", " &
                              "coalesce(t.anolectivo, 0) + CASE WHEN @seg THEN 1 ELSE 0 END AS ""AnoLetivo"" " &
                              "FROM matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno JOIN turma t ON t.pk_turma = m.fk_turma " &
                              "LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao " &
                              "WHERE (cardinality(@a) = 0 AND m.fk_turma = @t) OR (cardinality(@a) > 0 AND m.fk_aluno = ANY(@a) AND (@t = 0 OR m.fk_turma = @t)) " &
                              "ORDER BY coalesce(m.numero, 0), i.nome", "t", idTurma, "a", Db.Arr(idsAlunos), "seg", anoSeguinte)
            ' The id names the report layout, and the second argument is its title.
            Dim r = RelatorioTelerik.Novo(id, If(boletimNoTitulo, "Boletim de matrícula", "Boletim de renovação de matrícula"))
            ' The Comentario field exists only when text is given, so a layout can hide it when it
            ' is absent.
            If Not String.IsNullOrEmpty(comentario) Then RelatorioTelerik.Campo(r, "Comentario", comentario)
            RelatorioTelerik.Tabela(r, "Alunos", alunos)
            If comDisciplinas Then
                ' One row per subject in the curricular offer of each selected enrolment's class,
                ' keyed by IdAluno so the layout can group them under each pupil. Nota is the
                ' grade with the highest periodo for that enrolment and subject, or empty. With no
                ' pupils selected, the array is empty and no rows come back.
                Dim disc = Db.Q("SELECT m.fk_aluno AS ""IdAluno"", coalesce(d.nomeextenso, d.nome, '') AS ""Disciplina"", " &
                                "CASE WHEN @n THEN coalesce((SELECT av.nota FROM avaliacaodisciplina av WHERE av.fk_matricula = m.pk_matricula AND av.fk_disciplina = d.pk_disciplina " &
                                "ORDER BY av.periodo DESC LIMIT 1), '') ELSE '' END AS ""Nota"" FROM matricula m JOIN ofertacurricular oc ON oc.fk_turma = m.fk_turma " &
                                "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                "WHERE m.pk_matricula = ANY(@m) ORDER BY m.fk_aluno, mc.ordem, d.nomeextenso", "n", comNotas,
                                "m", Db.Arr(alunos.Rows.Cast(Of DataRow)().Select(Function(x) CInt(x("IdMatricula")))))
                RelatorioTelerik.Tabela(r, "Disciplinas", disc)
            End If
            ' The footer is added only with text. Its heading falls back to "Observações" when no
            ' title is given.
            If Not String.IsNullOrEmpty(textoRodape) Then RelatorioTelerik.Campo(r, If(String.IsNullOrEmpty(tituloRodape), "Observações", tituloRodape), textoRodape)
            ' Exporting is the last step, so every field and table must be added before it.
            Return RelatorioTelerik.Exporta(r, formato)
        End Function

    End Module

End Namespace

Namespace InovarServices.EnsinoSecundario.Impressao

    ''' <summary>The re-enrolment bulletin of secondary education, with the subjects and grades when asked.</summary>
    Public Class S12

        ''' <summary>
        ''' Print passes ComDisciplinas and ComNotas to Gera unchanged. This bulletin has no
        ''' next-year option, because anoSeguinte is always False.
        ''' </summary>
        Public Class Input
            Public Property Id As String = ""
            Public Property AlunosId As New List(Of Integer)
            Public Property TurmaId As Integer
            Public Property BoletimNoTitulo As Boolean
            Public Property ComDisciplinas As Boolean
            Public Property ComNotas As Boolean
            Public Property Comentario As String = ""
            Public Property ContentType As InovarMais.Core.Shared.DownloadContentType = InovarMais.Core.Shared.DownloadContentType.PDF
            Public Property DisciplinasDaMatricula As Boolean
            Public Property MostraAnoTurma As Boolean
            Public Property MostraTransferencia As Boolean
            Public Property MostraMoral As Boolean
            Public Property TextoRodape As String = ""
            Public Property TituloTextoRodape As String = ""
            Public Property MostraAutorizacaoSaida As Boolean
            Public Property MostraAutorizacaoSaida_Acompanhado As Boolean
            Public Property MostraAutorizacaoSaida_Furos As Boolean
            Public Property MostraAutorizacaoSaida_HoraAlmoco As Boolean
            Public Property MostraAutorizacaoSaida_Intervalos As Boolean
            Public Property MostraAutorizacaoSaida_Livre As Boolean
            Public Property MostraAutorizacaoSaida_UltimoTempo As Boolean
            Public Property MostraEnsinoArticulado As Boolean
            Public Property MostraConsentimentos As Boolean
            Public Property MostraEnquadramento As Boolean
            Public Property LegendaFolhaSeparada As Boolean
        End Class

        ''' <summary>The bulletins; the consultation of the pupils' data is logged (RGPD) with the caller's address and the user's entity.</summary>
        Public Function Print(input As Input, ip As String, modulo As String, vista As String, entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade) As Byte()
            ' The bulletin is built before anything is logged. If Gera throws, the consultation is
            ' never recorded.
            Dim bytes = Boletim.Gera(input.Id, input.TurmaId, input.AlunosId, input.BoletimNoTitulo, input.Comentario, input.TextoRodape, input.TituloTextoRodape,
                                     input.ComDisciplinas, input.ComNotas, input.ContentType, False)
            ' The logged pupils match the selection Gera made. They are the ones given, else every
            ' pupil with an enrolment in the class.
            Dim ids = If(input.AlunosId IsNot Nothing AndAlso input.AlunosId.Count > 0, input.AlunosId,
                         Db.Ints("SELECT fk_aluno FROM matricula WHERE fk_turma = @t", "t", input.TurmaId))
            ' Records which personal fields the printout exposed, for each pupil in ids.
            RelatorioTelerik.Regista(ip, modulo, vista, entUtilizador, ids, New List(Of String) From {"Nome", "Data de nascimento", "Morada", "Encarregado de educação"})
            Return bytes
        End Function

    End Class

    ''' <summary>The request to cancel the enrolment in some subjects (S08).</summary>
    Public Class S08

        ''' <summary>The subjects of the enrolment's class (columns Disciplinas and Turma).</summary>
        Public Function GetDisciplinas(idMatricula As Integer) As DataTable
            ' One row per subject offered to the enrolment's class, with the class name repeated
            ' on every row. An unknown enrolment yields an empty table.
            Return Db.Q("SELECT coalesce(d.nomeextenso, d.nome, '') AS ""Disciplinas"", coalesce(t.designacao, '') AS ""Turma"" FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                        "JOIN ofertacurricular oc ON oc.fk_turma = m.fk_turma JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                        "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE m.pk_matricula = @m ORDER BY mc.ordem, d.nomeextenso", "m", idMatricula)
        End Function

        ''' <summary>
        ''' The request, addressed to the head of the management body: the school, the report's id,
        ''' the school year, the pupil, the subjects chosen (dt: Disciplinas, Turma), the reason field
        ''' when incluirMotivo, place and date, the guardian's signature when comEncarregado, the
        ''' decision field when comDespacho, and the user and time of the print.
        ''' </summary>
        Public Function GetReport(dt As DataTable, incluirMotivo As Boolean, idMatricula As Integer, idRelatorio As String, idAluno As Integer, anoLetivo As Integer,
                                  nomeEscola As String, tipoOrgaoGestao As String, local As String, dataExtenso As String, utilizador As String, dataImpressao As Date,
                                  motivo As String, comEncarregado As Boolean, comDespacho As Boolean) As Byte()
            ' The guardian is joined with LEFT JOIN, so a pupil without one still gives a row with
            ' ee empty. An unknown enrolment gives no row.
            Dim al = Db.Q("SELECT coalesce(a.nome, '') AS nome, coalesce(a.numeroprocesso, 0) AS processo, coalesce(e.nome, '') AS ee FROM matricula m " &
                          "JOIN identaluno a ON a.pk_identaluno = m.fk_aluno LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao " &
                          "WHERE m.pk_matricula = @m", "m", idMatricula)
            Dim r = RelatorioTelerik.Novo("S08", "Requerimento de Anulação de Matrícula por Disciplina")
            RelatorioTelerik.Campo(r, "Escola", nomeEscola)
            RelatorioTelerik.Campo(r, "IDRelatorio", idRelatorio)
            ' The year is shown as a span, so 2023 becomes "2023/2024".
            RelatorioTelerik.Campo(r, "AnoLetivo", anoLetivo & "/" & (anoLetivo + 1))
            RelatorioTelerik.Campo(r, "Destinatario", "Exmo(a). Sr(a). Presidente do(a) " & tipoOrgaoGestao)
            ' Without the enrolment row, the Aluno and Processo fields are never set.
            If al.Rows.Count > 0 Then
                RelatorioTelerik.Campo(r, "Aluno", Db.Str(al.Rows(0), "nome"))
                RelatorioTelerik.Campo(r, "Processo", Db.I(al.Rows(0), "processo"))
            End If
            RelatorioTelerik.Campo(r, "Pedido", "Vem requerer a anulação da matrícula nas disciplinas seguintes.")
            ' dt is put in as given. Callers normally pass only the chosen rows of GetDisciplinas.
            RelatorioTelerik.Tabela(r, "Disciplinas", dt)
            ' A Nothing motivo becomes an empty field, so the layout still shows the reason area.
            If incluirMotivo Then RelatorioTelerik.Campo(r, "Motivo", If(motivo, ""))
            RelatorioTelerik.Campo(r, "LocalData", local & ", " & dataExtenso)
            ' The signature name needs both comEncarregado and a found enrolment. The name may
            ' still be empty when no guardian is linked.
            If comEncarregado AndAlso al.Rows.Count > 0 Then RelatorioTelerik.Campo(r, "EncarregadoEducacao", Db.Str(al.Rows(0), "ee"))
            ' Set to an empty value so the layout shows a blank decision area to be filled in by
            ' hand.
            If comDespacho Then RelatorioTelerik.Campo(r, "Despacho", "")
            ' The print time uses a 24-hour clock, so it reads the same in any culture's default.
            RelatorioTelerik.Campo(r, "Impresso", utilizador & " " & dataImpressao.ToString("dd-MM-yyyy HH:mm"))
            ' This request is always exported as PDF, whatever format other bulletins use.
            Return RelatorioTelerik.Exporta(r, InovarMais.Core.Shared.DownloadContentType.PDF)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario

    Partial Public Class ImpressoesService

        ''' <summary>The terms (termos) of a class: per pupil, by number, the term book and sheet of his secondary qualification.</summary>
        Public Function ImprimeS019(idTurma As Integer) As DataTable
            ' LEFT JOIN keeps pupils with no secondary qualification, with empty Livro and Folha.
            ' A null activo counts as active. A pupil with several active records appears once per
            ' record.
            Dim dt = Db.Q("SELECT m.fk_aluno AS ""FK_Aluno"", coalesce(m.numero, 0) AS ""Numero"", coalesce(i.numeroprocesso, 0) AS ""Processo"", coalesce(i.nome, '') AS ""Nome"", " &
                          "coalesce(h.livro, '') AS ""Livro"", coalesce(h.folha, '') AS ""Folha"" FROM matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                          "LEFT JOIN habilitacoessecundario h ON h.fk_aluno = m.fk_aluno AND coalesce(h.activo, true) WHERE m.fk_turma = @t ORDER BY coalesce(m.numero, 0), i.nome",
                          "t", idTurma)
            ' The table name is set so consumers can find the S019 data by name.
            dt.TableName = "S019"
            Return dt
        End Function

    End Class

End Namespace
