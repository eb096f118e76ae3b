Imports System.IO
Imports InovarMais.Core.Shared

Namespace ManuaisEscolares.Services

    ''' <summary>The school textbooks service.</summary>
    Partial Public Class ManuaisGeral
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The list of the school textbooks adopted (EB135m).</summary>
    Partial Public Class EB135m

        Partial Public Class Input
            Public Property ContentType As DownloadContentType = DownloadContentType.PDF
            ''' <summary>The curricular years (grades): key and name.</summary>
            Public Property Anos As New List(Of KeyValuePair(Of Integer, String))
            Public Property ImprimirDisciplinasSemManual As Boolean
            ''' <summary>The subjects, by key or name; none means all.</summary>
            Public Property ListaDisciplinas As New List(Of String)
            Public Property AnoLetivo As Integer
            Public Property AnoLetivoTexto As String = ""
            Public Property Profissional As Boolean
        End Class

        ''' <summary>
        ''' The textbooks (manualescolar) of the school year for the years and subjects given, by
        ''' year and subject: Ano, Disciplina, Titulo, Autores, Editora, ISBN, Preco; with
        ''' ImprimirDisciplinasSemManual also the subjects of those years' classes that have none.
        ''' Rendered in the format asked (PDF, Word or Excel).
        ''' </summary>
        Public Function Print(p As Input) As Stream
            Dim anos = Db.Arr(If(p.Anos, New List(Of KeyValuePair(Of Integer, String))).Select(Function(a) a.Key))
            Dim discs = If(p.ListaDisciplinas, New List(Of String)).ToArray()
            Dim dt = Db.Q("WITH disc AS (SELECT DISTINCT t.fk_ano, mc.fk_disciplina FROM turma t JOIN ofertacurricular oc ON oc.fk_turma = t.pk_turma " &
                          "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular WHERE t.anolectivo = @l AND t.fk_ano = ANY(@a) AND @s " &
                          "UNION SELECT fk_ano, fk_disciplina FROM manualescolar WHERE anolectivo = @l AND fk_ano = ANY(@a) AND profissional = @p) " &
                          "SELECT coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') AS ""Ano"", coalesce(d.nomeextenso, '') AS ""Disciplina"", " &
                          "coalesce(me.titulo, '') AS ""Titulo"", coalesce(me.autores, '') AS ""Autores"", coalesce(me.editora, '') AS ""Editora"", coalesce(me.isbn, '') AS ""ISBN"", me.preco AS ""Preco"" " &
                          "FROM disc x JOIN disciplina d ON d.pk_disciplina = x.fk_disciplina LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = x.fk_ano " &
                          "LEFT JOIN manualescolar me ON me.anolectivo = @l AND me.fk_ano = x.fk_ano AND me.fk_disciplina = x.fk_disciplina AND me.profissional = @p " &
                          "WHERE (cardinality(@ds) = 0 OR d.pk_disciplina::text = ANY(@ds) OR d.nomeextenso = ANY(@ds)) AND (@s OR me.pk_manualescolar IS NOT NULL) " &
                          "ORDER BY x.fk_ano, d.nomeextenso, me.titulo",
                          "l", p.AnoLetivo, "a", anos, "s", p.ImprimirDisciplinasSemManual, "p", p.Profissional, "ds", discs)
            dt.TableName = "Manuais"
            Dim rpt As New Telerik.Reporting.Report With {.Name = "EB135m", .DocumentName = "Manuais escolares", .DataSource = dt}
            rpt.ReportParameters("AnoLetivo").Value = p.AnoLetivoTexto
            Dim f = "PDF"
            Select Case p.ContentType
                Case DownloadContentType.Word : f = "DOCX"
                Case DownloadContentType.Excel : f = "XLSX"
            End Select
            Return New MemoryStream(New Telerik.Reporting.Processing.ReportProcessor().RenderReport(f, rpt, Nothing).DocumentBytes)
        End Function

    End Class

End Namespace
