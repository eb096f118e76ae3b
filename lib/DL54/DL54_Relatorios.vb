Imports System.IO
Imports System.IO.Compression
Imports ClosedXML.Excel
Imports InovarDal.IdentOrmModel
Imports InovarServices.DALDTOs
Imports Telerik.Reporting

Namespace DL54

    ''' <summary>The statistics of the validated (decided) measures of a school year, by category, and of their evaluation at each moment.</summary>
    Public Class DL54_EstatisticaMedidasValidadasService

        Private ReadOnly _anoLetivo As Integer
        ''' <summary>
        ''' Moments whose evaluations are counted, in report order; Nothing becomes an empty list.
        ''' </summary>
        Private ReadOnly _momentos As List(Of OrganizacaoPeriodo)

        Public Sub New(anoLetivo As Integer, momentos As List(Of OrganizacaoPeriodo))
            _anoLetivo = anoLetivo
            _momentos = If(momentos, New List(Of OrganizacaoPeriodo))
        End Sub

        ''' <summary>
        ''' The report: for each category, the students with decided measures of it and the measures;
        ''' then, for each moment, the evaluations of each effectiveness.
        ''' </summary>
        Public Function GetReport(idRelatorio As String) As Relatorios.Alunos.EB209j
            ' Per category, counts distinct students and measures, over active processes of the
            ' year and decided measures only. Grouping also by c.ordem lets the result be sorted
            ' by it. Categories without a decided measure get no row.
            Dim porCategoria = Rows("SELECT c.descricao, COUNT(DISTINCT p.id_aluno) AS alunos, COUNT(*) AS medidas FROM dl54_medida m JOIN dl54_processo p ON p.id = m.id_processo " &
                                    "JOIN dl54_categoria c ON c.id = m.id_categoria WHERE p.ano_letivo = @ano AND p.ativo AND m.decidida GROUP BY c.descricao, c.ordem ORDER BY c.ordem",
                                    "ano", _anoLetivo).ToList()
            Dim dt As New DataTable("EB209j")
            ' Grupo separates the two parts: "Medidas validadas" marks category rows, and the
            ' moment's designation marks evaluation rows.
            dt.Columns.Add("Grupo", GetType(String))
            dt.Columns.Add("Descricao", GetType(String))
            dt.Columns.Add("Alunos", GetType(Integer))
            dt.Columns.Add("Total", GetType(Integer))
            For Each r In porCategoria
                dt.Rows.Add("Medidas validadas", Str(r, "descricao"), Int(r, "alunos"), Int(r, "medidas"))
            Next
            ' For each moment, one row per effectiveness in the order of Todas, zero counts
            ' included. An aggregate query without GROUP BY always returns one row, so First finds
            ' it.
            For Each m In _momentos
                For Each tipo In DL54_AvaliacaoMedidas.Todas
                    Dim c = Rows("SELECT COUNT(DISTINCT id_aluno) AS alunos, COUNT(*) AS total FROM dl54_avaliacao WHERE ano_letivo = @ano AND id_momento = @m AND eficacia = @e",
                                 "ano", _anoLetivo, "m", CStr(m.Id), "e", tipo.Id).First()
                    dt.Rows.Add(m.Designacao, tipo.Descricao, Int(c, "alunos"), Int(c, "total"))
                Next
            Next
            Dim rpt As New Relatorios.Alunos.EB209j()
            ' An empty id keeps the report's own document name.
            If Not String.IsNullOrEmpty(idRelatorio) Then rpt.DocumentName = idRelatorio
            rpt.ReportParameters.Add("AnoLetivo", ReportParameterType.Integer, _anoLetivo)
            rpt.DataSource = dt
            Return rpt
        End Function

    End Class

    ''' <summary>The evaluations of the measures' effectiveness exported to Excel: one sheet (or, zipped, one file) per class.</summary>
    Public NotInheritable Class DL54_AvaliacaoExcelService
        ''' <summary>
        ''' Only shared members are used, so no instance is created.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>One workbook with a sheet per class.</summary>
        Public Shared Function GetExcel(turmas As List(Of DTOTurmas), anoLetivo As Integer, momentos As List(Of OrganizacaoPeriodo), numProcesso As Boolean, obs As Boolean) As Byte()
            Using wb As New XLWorkbook()
                For Each t In turmas
                    Folha(wb, t, anoLetivo, momentos, numProcesso, obs)
                Next
                ' With no classes, a blank "DL54" sheet is added so the saved workbook still has a
                ' worksheet.
                If wb.Worksheets.Count = 0 Then wb.Worksheets.Add("DL54")
                Return Guardar(wb)
            End Using
        End Function

        ''' <summary>A zip with one workbook per class.</summary>
        Public Shared Function GetZip(turmas As List(Of DTOTurmas), anoLetivo As Integer, momentos As List(Of OrganizacaoPeriodo), numProcesso As Boolean, obs As Boolean) As Byte()
            Using ms As New MemoryStream()
                ' leaveOpen True keeps ms usable after the archive is disposed. Disposing the
                ' archive writes its closing records, so ToArray must come after the zip's End
                ' Using.
                Using zip As New ZipArchive(ms, ZipArchiveMode.Create, True)
                    Dim nomes As New HashSet(Of String)
                    For Each t In turmas
                        Dim nome = NomeFicheiro(t)
                        ' HashSet.Add returns False for a name already taken, so repeats are
                        ' numbered: two "7.º A" classes give "7.º A.xlsx" and "7.º A (2).xlsx".
                        Dim n = nome, i = 2
                        While Not nomes.Add(n)
                            n = nome & " (" & i & ")"
                            i += 1
                        End While
                        Dim entry = zip.CreateEntry(n & ".xlsx")
                        Using es = entry.Open()
                            ' Each entry is a complete one-class workbook built by GetExcel.
                            Dim bytes = GetExcel(New List(Of DTOTurmas) From {t}, anoLetivo, momentos, numProcesso, obs)
                            es.Write(bytes, 0, bytes.Length)
                        End Using
                    Next
                End Using
                Return ms.ToArray()
            End Using
        End Function

        Private Shared Function NomeFicheiro(t As DTOTurmas) As String
            ' Falls back to "Turma " plus the class key, e.g. "Turma 42", when the name is empty.
            ' Characters not allowed in file names are then replaced by underscores.
            Dim nome = If(String.IsNullOrEmpty(t.NomeTurmaComNomeAnoEscolar), "Turma " & t.PK_Turma, t.NomeTurmaComNomeAnoEscolar)
            For Each c In Path.GetInvalidFileNameChars()
                nome = nome.Replace(c, "_"c)
            Next
            Return nome
        End Function

        ''' <summary>
        ''' Saves the workbook to memory and returns its bytes.
        ''' </summary>
        Private Shared Function Guardar(wb As XLWorkbook) As Byte()
            Using ms As New MemoryStream()
                wb.SaveAs(ms)
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>A sheet: number and name of each student, then, for each moment and subject, the effectiveness (and the remarks when obs).</summary>
        Private Shared Sub Folha(wb As XLWorkbook, t As DTOTurmas, anoLetivo As Integer, momentos As List(Of OrganizacaoPeriodo), numProcesso As Boolean, obs As Boolean)
            ' Moment ids are turned into text to compare with id_momento in the query and in the
            ' column grouping below.
            Dim ids = momentos.Select(Function(m) CStr(m.Id)).ToArray()
            ' Reads the evaluations of the class, year and moments. The LEFT JOIN gives
            ' numero_ordem 0 to students with no dl54_aluno_turma row.
            Dim linhas = Rows("SELECT v.id_aluno, v.processo, v.nome_aluno, v.id_momento, v.nome_extenso, v.eficacia, v.obs, COALESCE(a.numero_ordem, 0) AS numero_ordem " &
                              "FROM dl54_avaliacao v LEFT JOIN dl54_aluno_turma a ON a.aplicacao = v.aplicacao AND a.id_turma = v.id_turma AND a.id_aluno = v.id_aluno " &
                              "WHERE v.id_turma = @t AND v.ano_letivo = @ano AND v.id_momento = ANY(@m)", "t", t.PK_Turma, "ano", anoLetivo, "m", ids).ToList()
            Dim nomeFolha = NomeFicheiro(t)
            ' Excel sheet names hold at most 31 characters and cannot contain []:*?/\, so the name
            ' is cut and these characters are replaced.
            If nomeFolha.Length > 31 Then nomeFolha = nomeFolha.Substring(0, 31)
            For Each c In "[]:*?/\".ToCharArray()
                nomeFolha = nomeFolha.Replace(c, "_"c)
            Next
            ' A name already in the workbook is retried as its first 27 characters plus " (2)", "
            ' (3)" and so on, which stays within 31 characters for one-digit numbers.
            Dim base = nomeFolha, n = 2
            While wb.Worksheets.Any(Function(w) w.Name = nomeFolha)
                nomeFolha = Left(base, 27) & " (" & n & ")"
                n += 1
            End While
            Dim ws = wb.Worksheets.Add(nomeFolha)
            ws.Cell(1, 1).Value = If(numProcesso, "Processo", "N.º")
            ws.Cell(1, 2).Value = "Nome"
            ' Pairs of moment id and subject: moments in the given order, subjects alphabetical
            ' within each. Only pairs with at least one evaluation in the class get a column.
            Dim colunas As New List(Of Tuple(Of String, String))
            For Each m In momentos
                For Each d In linhas.Where(Function(r) Str(r, "id_momento") = CStr(m.Id)).Select(Function(r) Str(r, "nome_extenso")).Distinct().OrderBy(Function(x) x)
                    colunas.Add(Tuple.Create(CStr(m.Id), d))
                    ' Without obs, the k-th pair is in column 2 + k. With obs, its effectiveness
                    ' is in column 2k + 1 and its remarks in column 2k + 2, so the first pair
                    ' takes columns 3 and 4 and the second takes 5 and 6.
                    ws.Cell(1, 2 + colunas.Count * If(obs, 2, 1) - If(obs, 1, 0)).Value = m.Designacao & " - " & d
                    If obs Then ws.Cell(1, 2 + colunas.Count * 2).Value = m.Designacao & " - " & d & " (observações)"
                Next
            Next
            Dim linha = 2
            ' One row per student. With numProcesso, students are sorted by the numeric value of
            ' the process number, so "12" comes before "103"; otherwise by order number. Ties are
            ' then sorted by name.
            For Each al In linhas.GroupBy(Function(r) Int(r, "id_aluno")).OrderBy(Function(g) If(numProcesso, Val(Str(g.First(), "processo")), Int(g.First(), "numero_ordem"))).ThenBy(Function(g) Str(g.First(), "nome_aluno"))
                ws.Cell(linha, 1).Value = If(numProcesso, Str(al.First(), "processo"), CStr(Int(al.First(), "numero_ordem")))
                ws.Cell(linha, 2).Value = Str(al.First(), "nome_aluno")
                For i = 0 To colunas.Count - 1
                    Dim col = colunas(i)
                    ' A student without an evaluation for the pair leaves the cell empty.
                    Dim r = al.FirstOrDefault(Function(x) Str(x, "id_momento") = col.Item1 AndAlso Str(x, "nome_extenso") = col.Item2)
                    If r Is Nothing Then Continue For
                    Dim ef = DL54_AvaliacaoMedidas.FromId(Int(r, "eficacia"))
                    ' Same column arithmetic as the header, counted from zero: i = 0 writes column
                    ' 3 and, with obs, column 4.
                    ws.Cell(linha, 3 + i * If(obs, 2, 1)).Value = If(ef Is Nothing, "", ef.Descricao)
                    If obs Then ws.Cell(linha, 4 + i * 2).Value = Str(r, "obs")
                Next
                linha += 1
            Next
        End Sub

    End Class

End Namespace
