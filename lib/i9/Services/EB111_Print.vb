Imports InovarMais.Core
Imports InovarMais.Core.Shared

Namespace i9.Services.Reports

    ''' <summary>A file made by a report: its bytes, name and kind.</summary>
    Public Class FileModel
        Public Property File As Byte()
        Public Property FileName As String
        Public Property ContentType As DownloadContentType
    End Class

End Namespace

Namespace i9.Services.Reports.Reports

    Partial Public Class EB111

        ''' <summary>
        ''' The minutes of a pedagogical team meeting (equipapedagogicaactas): number, date, time
        ''' and room, the classes it covers, the chair and the secretary, the subjects of the
        ''' curricular offers given with their teachers, the other elements present, the agenda
        ''' (files, with comAnexos) and the text of the minutes. folhaUnica prints it as one sheet
        ''' (the text together with the heading); folhaSeparada puts the signatures on a page of
        ''' their own.
        ''' </summary>
        Public Shared Function Print(pkEquipa As Integer, folhaSeparada As Boolean, comRodape As Boolean, lPKOfertaCurricular As List(Of Integer), comAnexos As Boolean,
                                     comDataImpressao As Boolean, logosUsamConfigGeral As Boolean, nomeReduzido As Boolean, tipo As DownloadContentType,
                                     nomeRelatorio As String, anoLectivo As Integer, folhaUnica As Boolean) As FileModel
            ' p sends a Nothing value as DBNull.Value, so a missing argument becomes an SQL NULL
            ' rather than an unbound parameter.
            Dim p = Function(n As String, v As Object) SQL.Parameter(n, If(v, DBNull.Value))
            ' The single row of the minutes. The LEFT JOINs keep it when the room, chair or
            ' secretary is missing, and coalesce turns those into empty text. An unknown pkEquipa
            ' gives an empty table, and then none of the minute's own parameters below is added.
            Dim ata = SQL.Q(BdItem.Inovar, "SELECT a.numeroata, a.data, a.hora, coalesce(a.acta, '') AS acta, coalesce(s.abreviatura, '') AS sala, " &
                            "coalesce(pp.nome, '') AS presidente, coalesce(ps.nome, '') AS secretario FROM equipapedagogicaactas a " &
                            "LEFT JOIN sala s ON s.pk_sala = a.fk_sala LEFT JOIN professor pp ON pp.pk_professor = a.fk_presidente " &
                            "LEFT JOIN professor ps ON ps.pk_professor = a.fk_secretario WHERE a.pk_equipapedagogicaactas = @a", p("a", pkEquipa))
            ' nomeRelatorio names both the report and its document, and is returned unchanged as
            ' the FileName, with no extension added.
            Dim rpt As New Telerik.Reporting.Report() With {.Name = nomeRelatorio, .DocumentName = nomeRelatorio}
            ' Every parameter is added as a String, so each value, whatever its type, reaches the
            ' report as text through Convert.ToString.
            Dim par = Sub(nome As String, valor As Object) rpt.ReportParameters.Add(nome, Telerik.Reporting.ReportParameterType.String, Convert.ToString(valor))
            ' string_agg joins the classes into one line ordered by class designation. Each item
            ' is the year's short name, or its designation when the short name is empty, followed
            ' by the class designation and trimmed. An aggregate without GROUP BY yields one row
            ' even when there are no classes; that row holds NULL.
            Dim turmas = SQL.Q(BdItem.Inovar, "SELECT string_agg(trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')), ', ' ORDER BY t.designacao) " &
                               "FROM equipapedagogicaactasturma et JOIN turma t ON t.pk_turma = et.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano " &
                               "WHERE et.fk_equipapedagogicaactas = @a", p("a", pkEquipa))
            ' The school year spans anoLectivo and the next year, so a value N is printed as
            ' "N/N+1".
            par("AnoLetivo", anoLectivo & "/" & (anoLectivo + 1))
            par("Turmas", If(turmas.Rows.Count = 0, "", Convert.ToString(turmas.Rows(0)(0))))
            If ata.Rows.Count > 0 Then
                Dim r = ata.Rows(0)
                par("NumeroAta", r("numeroata"))
                ' The date is printed as day-month-year with dashes; a NULL date gives empty text.
                par("Data", If(IsDBNull(r("data")), "", CDate(r("data")).ToString("dd-MM-yyyy")))
                par("Hora", r("hora"))
                par("Sala", r("sala"))
                par("Presidente", r("presidente"))
                par("Secretario", r("secretario"))
                ' With folhaUnica the text goes in as a parameter. Otherwise it is added as its
                ' own TextBox further down, so it is printed only once either way.
                If folhaUnica Then par("Acta", r("acta"))
            End If
            If comDataImpressao Then par("DataImpressao", Date.Now.ToString("dd-MM-yyyy"))
            ' With nomeReduzido the teacher's short name is used when it is not empty, falling
            ' back to the full name.
            Dim nomeProf = If(nomeReduzido, "coalesce(nullif(pr.nomereduzido, ''), pr.nome, '')", "coalesce(pr.nome, '')")
            ' One row per subject and teacher of the chosen offers, sorted by subject and then
            ' teacher. A subject with several teachers in the class gives several rows, and one
            ' with none keeps a row with an empty teacher. A Nothing list becomes an empty array,
            ' which ANY matches against nothing, so the table is empty.
            Dim presencas = SQL.Q(BdItem.Inovar, "SELECT coalesce(d.nomeextenso, '') AS ""Disciplina"", " & nomeProf & " AS ""Docente"" FROM ofertacurricular oc " &
                                  "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                  "LEFT JOIN ligacaoprofessorturma l ON l.fk_turma = oc.fk_turma AND l.fk_disciplina = d.pk_disciplina LEFT JOIN professor pr ON pr.pk_professor = l.fk_professor " &
                                  "WHERE oc.pk_ofertacurricular = ANY(@o) ORDER BY 1, 2", p("o", If(lPKOfertaCurricular, New List(Of Integer)).ToArray()))
            ' The names are set to the exact casing the report binds to. Any column not named
            ' disciplina, ignoring case, becomes Docente.
            For Each c As DataColumn In presencas.Columns
                c.ColumnName = If(c.ColumnName.ToLowerInvariant() = "disciplina", "Disciplina", "Docente")
            Next
            rpt.DataSource = presencas
            Dim outros = SQL.Q(BdItem.Inovar, "SELECT coalesce(disciplina, '') AS disciplina FROM equipapedagogicaactasoutroselementos WHERE fk_equipapedagogicaactas = @a ORDER BY 1", p("a", pkEquipa))
            ' The other elements' table is added only when there is at least one row.
            If outros.Rows.Count > 0 Then rpt.Items.Add(New Telerik.Reporting.Table() With {.Name = "OutrosElementos", .DataSource = outros})
            If comAnexos Then
                ' The agenda files are listed in the order of their number. Without comAnexos this
                ' query is not run at all.
                Dim anexos = SQL.Q(BdItem.Inovar, "SELECT coalesce(f.descricao, '') AS descricao FROM equipapedagogicaatasficheiro af JOIN ficheirosequipapedagogicaacta f " &
                                   "ON f.pk_ficheirosequipapedagogicaacta = af.fk_ficheirosequipapedagogicaactas WHERE af.fk_equipapedagogicaata = @a ORDER BY f.numero", p("a", pkEquipa))
                If anexos.Rows.Count > 0 Then rpt.Items.Add(New Telerik.Reporting.Table() With {.Name = "Anexos", .DataSource = anexos})
            End If
            If Not folhaUnica AndAlso ata.Rows.Count > 0 Then rpt.Items.Add(New Telerik.Reporting.TextBox() With {.Name = "Acta", .Value = Convert.ToString(ata.Rows(0)("acta"))})
            If folhaSeparada Then rpt.Items.Add(New Telerik.Reporting.TextBox() With {.Name = "Assinaturas", .Value = "O Presidente / O Secretário"})
            ' PDF is the default: Word renders DOCX, Excel renders XLSX, and any other tipo
            ' renders PDF while ContentType still reports tipo.
            Dim formato = "PDF"
            Select Case tipo
                Case DownloadContentType.Word : formato = "DOCX"
                Case DownloadContentType.Excel : formato = "XLSX"
            End Select
            Return New FileModel With {.File = New Telerik.Reporting.Processing.ReportProcessor().RenderReport(formato, rpt, Nothing).DocumentBytes,
                                       .FileName = nomeRelatorio, .ContentType = tipo}
        End Function

    End Class

End Namespace
