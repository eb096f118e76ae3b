Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports InovarMais.Core.Extensions
Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    ''' <summary>
    ''' The marks by assessment domain of the classes' pupils (avaliacaodominio) in Excel (EB220): one
    ''' row per pupil (Turma, Numero, Aluno) and one column per subject and domain ("MAT - Números").
    ''' The period given, or with usaIntercalares the interim moment (fk_momento) of that key.
    ''' </summary>
    Public NotInheritable Class PautaParametrosDominiosExcel

        ''' <summary>
        ''' Private, so the class is only used through its shared functions; it keeps no state
        ''' between calls.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>The marks of the class given as a table, its columns the subjects' domains in order.</summary>
        Public Shared Function GetTabela(turma As DTOTurmas, periodoOuIdMomento As Integer, usaIntercalares As Boolean) As DataTable
            ' Year name and class name joined and trimmed, for example "7" and "B" give "7 B";
            ' with no year name the class name is used as it stands.
            Dim nomeTurma = If(String.IsNullOrEmpty(turma.NomeAnoEscolarFinal), turma.NomeTurma, (turma.NomeAnoEscolarFinal & " " & turma.NomeTurma).Trim())
            ' One row per pupil of the class and per domain mark. The LEFT JOINs keep a pupil with
            ' no marks as one row whose pk_disciplina is 0. @i decides whether @p is matched
            ' against fk_momento or against periodo. The ORDER BY sets the order of the table's
            ' rows.
            Dim notas = Db.Q("SELECT m.pk_matricula, coalesce(m.numeroordemturma, 0) AS numero, coalesce(a.nome, '') AS nome, " &
                             "coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, '') || ' - ' || coalesce(v.dominio, '') AS coluna, coalesce(v.nota, '') AS nota, " &
                             "coalesce(d.pk_disciplina, 0) AS pk_disciplina, coalesce(v.ordem, 0) AS ordem " &
                             "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                             "LEFT JOIN avaliacaodominio v ON v.fk_matricula = m.pk_matricula AND ((@i AND v.fk_momento = @p) OR (NOT @i AND v.periodo = @p)) " &
                             "LEFT JOIN disciplina d ON d.pk_disciplina = v.fk_disciplina " &
                             "WHERE m.fk_turma = @t ORDER BY coalesce(m.numeroordemturma, 0), a.nome", "t", turma.PK_Turma, "p", periodoOuIdMomento, "i", usaIntercalares).Rows.Cast(Of DataRow)().ToList()
            ' The table name falls back to "Turma" and the key when the class has no name, and
            ' GetByTurmasAsZip builds its file names from it.
            Dim dt As New DataTable(If(String.IsNullOrEmpty(nomeTurma), "Turma " & turma.PK_Turma, nomeTurma))
            dt.Columns.Add("Turma", GetType(String))
            dt.Columns.Add("Numero", GetType(Integer))
            dt.Columns.Add("Aluno", GetType(String))
            ' Column labels come only from rows that have a subject, sorted by subject key and
            ' then by domain order. The last Distinct keeps the first position of a label, so two
            ' domains with the same label share one column.
            Dim colunas = notas.Where(Function(r) Db.I(r, "pk_disciplina") <> 0) _
                .Select(Function(r) New With {Key .Coluna = Db.Str(r, "coluna"), Key .Disciplina = Db.I(r, "pk_disciplina"), Key .Ordem = Db.I(r, "ordem")}) _
                .Distinct().OrderBy(Function(c) c.Disciplina).ThenBy(Function(c) c.Ordem).Select(Function(c) c.Coluna).Distinct().ToList()
            For Each c In colunas
                ' Skips a label that is already a column, for example one equal to a fixed column
                ' name.
                If Not dt.Columns.Contains(c) Then dt.Columns.Add(c, GetType(String))
            Next
            ' Grouping by enrolment gives one row per pupil, in query order. A pupil without marks
            ' still gets a row, with empty domain cells.
            For Each g In notas.GroupBy(Function(r) Db.I(r, "pk_matricula"))
                Dim linha = dt.NewRow()
                linha("Turma") = nomeTurma
                linha("Numero") = Db.I(g.First(), "numero")
                linha("Aluno") = Db.Str(g.First(), "nome")
                ' When two marks map to the same label, the later one overwrites the earlier one.
                For Each r In g.Where(Function(x) Db.I(x, "pk_disciplina") <> 0)
                    linha(Db.Str(r, "coluna")) = Db.Str(r, "nota")
                Next
                dt.Rows.Add(linha)
            Next
            Return dt
        End Function

        ''' <summary>One workbook with the marks of all the classes given, their rows one after another in one sheet (columns of every class).</summary>
        Public Shared Function GetAllFlattenExcel(turmas As List(Of DTOTurmas), periodoOuIdMomento As Integer, usaIntercalares As Boolean) As Byte()
            ' MissingSchemaAction.Add adds each class's new columns as they appear, so a column
            ' another class lacks stays null in that class's rows.
            Dim todas As New DataTable("Pauta")
            ' A turmas of Nothing is handled like an empty list.
            For Each t In If(turmas, New List(Of DTOTurmas))
                todas.Merge(GetTabela(t, periodoOuIdMomento, usaIntercalares), False, MissingSchemaAction.Add)
            Next
            Return todas.ExportToNewXLSXByteArrayExcel(False, "Pauta")
        End Function

        ''' <summary>A zip archive with one workbook per class given, named after the class.</summary>
        Public Shared Function GetByTurmasAsZip(turmas As List(Of DTOTurmas), periodoOuIdMomento As Integer, usaIntercalares As Boolean) As Byte()
            Using ms As New MemoryStream()
                Using z As New ZipOutputStream(ms)
                    ' Disposing the zip stream then leaves ms open for reading afterwards.
                    z.IsStreamOwner = False
                    Dim usados As New HashSet(Of String)
                    For Each t In If(turmas, New List(Of DTOTurmas))
                        Dim dt = GetTabela(t, periodoOuIdMomento, usaIntercalares)
                        ' Removes the characters that are invalid in file names by splitting on
                        ' them and joining the pieces, so "7/B" becomes "7B".
                        Dim nome = String.Concat(dt.TableName.Split(Path.GetInvalidFileNameChars()))
                        Dim final = nome
                        Dim n = 1
                        ' Add returns False for a name already used. A second "7B" becomes "7B
                        ' (2)" and a third "7B (3)", and the loop also steps past a class already
                        ' called "7B (2)".
                        While Not usados.Add(final)
                            n += 1
                            final = nome & " (" & n & ")"
                        End While
                        Dim bytes = dt.ExportToNewXLSXByteArrayExcel(False, "Pauta")
                        z.PutNextEntry(New ZipEntry(final & ".xlsx") With {.DateTime = Date.Now, .Size = bytes.Length})
                        z.Write(bytes, 0, bytes.Length)
                        z.CloseEntry()
                    Next
                    ' Writes the end of the archive before its bytes are read.
                    z.Finish()
                End Using
                Return ms.ToArray()
            End Using
        End Function

    End Class

End Namespace
