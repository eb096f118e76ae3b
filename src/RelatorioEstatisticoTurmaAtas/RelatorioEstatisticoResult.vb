' Holds the statistics already computed for one class and assessment period, and renders them as a
' single Excel sheet. GetExcel first stores the student-numbering choice in a private field. It
' then writes label/value blocks and a series of tables from top to bottom, passing a row index
' through helpers that each return the row to continue from. The ToDataTable methods turn the list
' properties into tables whose first two columns, built by BuildDatatableAluno, are student number
' and name. The number comes from GetNumeroAluno, which reads the field GetExcel set, so calling
' those methods on their own uses the last stored choice (False before any export).
Imports InovarDal.IdentOrmModel
Imports DL54
Imports DW
Imports InovarServices

Namespace RelatorioEstatisticoTurmaAtas

    ''' <summary>
    ''' Every property read by GetExcel must be filled first: Momento, Momentos and the lists
    ''' without an initializer are dereferenced or enumerated directly during the export.
    ''' </summary>
    Public Class RelatorioEstatisticoResult

        Public Property AnoLetivo As Integer
        ''' <summary>
        ''' Periods of the year; their count sets the span of the header over the period columns,
        ''' and each one becomes a column in DL54ToDataTable.
        ''' </summary>
        Public Property Momentos As List(Of OrganizacaoPeriodo)
        Public Property Momento As OrganizacaoPeriodo
        Public Property NomeTurma As String
        Public Property TotalAlunos As Integer
        Public Property TotalAvaliados As Integer
        Public Property TotalSemNegativas As Integer
        ''' <summary>
        ''' Only the distinct names of these entries are listed in the sheet, so duplicates still
        ''' count in the total but appear once by name.
        ''' </summary>
        Public Property DisciplinasInsucesso As New List(Of DW.Entities.Disciplina)
        Public Property DistribuicaoAvaliacoesDisciplina As New DistribuicaoAvaliacoesAlunosResult
        Public Property AlunosAssiduidade As New List(Of AtingiuLimitesFaltasAluno)
        Public Property DL54_Avaliacao As New List(Of DL54_EstatisticaAlunoDisciplinas)
        Public Property DL54_MedidasNegativas As New List(Of DL54_MedidasNegativas)
        ''' <summary>
        ''' Nothing here yields an empty cell through GetTruncatedAsString rather than zero.
        ''' </summary>
        Public Property MediaTurma As Double?
        Public Property TaxaSucessoGlobal As Double
        Public Property MediaDasNegativas As Double?
        ''' <summary>
        ''' Written to the sheet exactly as given, column names included; nothing here reshapes it.
        ''' </summary>
        Public Property DadosPorMomento As New DataTable
        Public Property AlunosComComportamento As List(Of Aluno)
        Public Property AlunosComAcoesDisciplinares As List(Of Aluno)
        Public Property AlunosComNegativa_PT_MAT As List(Of AlunoDisciplinas)
        Public Property TurmaTemComportamentosConfigurados As Boolean

        'non persisted
        Private _numPautaTurmaProcesso As Boolean

        ''' <summary>
        ''' Builds the sheet top to bottom and returns the document's stream. The parameter picks
        ''' whether students are identified by process number (True) or class order (False), and is
        ''' kept in a field because the table builders called below read it.
        ''' </summary>
        Public Function GetExcel(numPautaTurmaProcesso As Boolean) As IO.Stream

            _numPautaTurmaProcesso = numPautaTurmaProcesso

            Using doc = New i9.ExcelManager.PrettyXLSX

                Dim slHeaderStyle = i9.ExcelManager.NamedCellStyle.Heading3
                Dim HHAlign = i9.ExcelManager.HorizontalAlignment.Left
                Dim slStyleTitle As i9.ExcelManager.NamedCellStyle = i9.ExcelManager.NamedCellStyle.Heading2
                Dim slStyleTitleChapter As i9.ExcelManager.NamedCellStyle = i9.ExcelManager.NamedCellStyle.Heading1

                ' Titles always start in this column; it is never changed below.
                Dim currentRIndex As Integer = 1
                Dim currentCIndex As Integer = 1

                ' The three header pairs sit side by side in row 1: each label goes in row 1 and
                ' its value in row 2 of its own column.
                ExcelSetDescricaoValor _
                    (doc, 1, 1, "Ano Letivo", AnoLetivo.ToStringAnoLectivo(), slHeaderStyle, HHAlign)

                ExcelSetDescricaoValor _
                    (doc, 1, 2, "Turma", Me.NomeTurma, slHeaderStyle, HHAlign)

                ' Only the last pair's return value is kept, which is enough because all three
                ' return the same row. Trace: label at row 1, value at row 2, returns 2; the next
                ' step makes it 3.
                currentRIndex = ExcelSetDescricaoValor _
                    (doc, 1, 3, "Momento", Me.Momento.Designacao, slHeaderStyle, HHAlign)

                currentRIndex += 1

                ' The integer counts are passed into a String parameter and converted implicitly.
                ExcelSetDescricaoValor _
                    (doc, currentRIndex, 1, "N.º alunos na turma no início do momento", Me.TotalAlunos, slHeaderStyle, HHAlign)

                ExcelSetDescricaoValor _
                    (doc, currentRIndex, 2, "N.º alunos avaliados", Me.TotalAvaliados, slHeaderStyle, HHAlign)

                currentRIndex = ExcelSetDescricaoValor _
                    (doc, currentRIndex, 3, "N.º alunos sem negativas", Me.TotalSemNegativas, slHeaderStyle, HHAlign)

                currentRIndex += 1

                ExcelSetTitle _
                    (doc, currentRIndex, currentCIndex, "Aproveitamento global", slStyleTitleChapter)

                currentRIndex += 1

                ExcelSetDescricaoValor _
                    (doc, currentRIndex, 1, "Média", Me.GetTruncatedAsString(Me.MediaTurma), slHeaderStyle, HHAlign)

                ExcelSetDescricaoValor _
                    (doc, currentRIndex, 2, "Taxa sucesso global", Me.GetTruncatedAsString(Me.TaxaSucessoGlobal), slHeaderStyle, HHAlign)

                ExcelSetDescricaoValor _
                    (doc, currentRIndex, 3, "Média das negativas", Me.GetTruncatedAsString(Me.MediaDasNegativas), slHeaderStyle, HHAlign)

                ' Skips the value row just written plus one blank row.
                currentRIndex += 2

                ' Adds 1 rather than 2, so the next block starts directly under this table with no
                ' blank row.
                currentRIndex = doc.AddTable _
                    (Me.DadosPorMomento, currentRIndex, 1, i9.ExcelManager.TableStyleType.TableStyleMedium9).EndRowIndex + 1

                ExcelSetDescricaoValor _
                    (doc, currentRIndex, 1, "N.º disciplinas com 50% ou mais de insucesso", Me.DisciplinasInsucesso.Count, slHeaderStyle, HHAlign)

                ' Uses the overload with a span of 2 and a non-centered value; its return value is
                ' ignored, so the next step skips over the label and value rows by hand.
                ExcelSetDescricaoValor _
                    (doc, currentRIndex, 2, "Disciplinas com 50% ou mais de insucesso", String.Join(", ", Me.DisciplinasInsucesso.Select(Function(x) x.Nome).Distinct), 2, slHeaderStyle, HHAlign, False)

                currentRIndex += 2

                ExcelSetTitle(doc, currentRIndex, currentCIndex, "Avaliações individuais, com média e n.º de negativas", slStyleTitleChapter)
                currentRIndex += 1


                ' Only the first table is rendered. If DadosDisciplinas is empty, no table is
                ' added for this section.
                Dim primeiraTabela = Me.DistribuicaoAvaliacoesDisciplina.DadosDisciplinas.FirstOrDefault
                If primeiraTabela IsNot Nothing Then
                    ' Headers come from the captions, which can differ from the internal column
                    ' names.
                    Dim dataset = DataTableSetColumnNameFromColumnCaption(primeiraTabela)

                    ' AddDataTable already leaves one blank row; the extra 1 leaves two before the
                    ' next title.
                    currentRIndex = AddDataTable(dataset, doc, currentRIndex) + 1
                End If

                ExcelSetTitle(doc, currentRIndex, currentCIndex, "Alunos com insucesso a Português e a Matemática", slStyleTitleChapter)
                currentRIndex += 1

                currentRIndex = AddDataTable(Me.NegativasSimultaneasToDataTable, doc, currentRIndex) + 1

                ExcelSetTitle(doc, currentRIndex, currentCIndex, "Alunos que beneficiaram de medidas ao abrigo do DL54/2018", slStyleTitleChapter)
                currentRIndex += 1

                ExcelSetTitle(doc, currentRIndex, currentCIndex, "Eficácia das medidas", i9.ExcelManager.NamedCellStyle.Heading2)
                currentRIndex += 1

                ' Starts at column 4 because DL54ToDataTable puts number, name and measure level
                ' in columns 1–3 and the periods after them.
                doc.SetCellValueWithSpan(currentRIndex, 4, "N.º de avaliações negativas", 0, Me.Momentos.Count, slHeaderStyle, HHAlign)
                currentRIndex += 1

                currentRIndex = AddDataTable(DL54ToDataTable(), doc, currentRIndex) + 1

                ExcelSetTitle(doc, currentRIndex, currentCIndex, "Efeito no insucesso", i9.ExcelManager.NamedCellStyle.Heading2)
                currentRIndex += 1

                ' No extra row is added here, so the next title sits after a single blank row.
                currentRIndex = AddDataTable(DL54AvaliacaoToDataTable, doc, currentRIndex)


                currentRIndex = AddDataTableAndTitle _
                    ("Alunos com problemas de assiduidade",
                     AssiduidadeToDataTable(), doc, currentRIndex, currentCIndex, slStyleTitleChapter)

                ExcelSetTitle(doc, currentRIndex, currentCIndex, "Indisciplina", slStyleTitleChapter)
                currentRIndex += 1

                currentRIndex = AddDataTableAndTitle _
                    ("Alunos com registos de comportamento negativo",
                     ComportamentosToDataTable(), doc, currentRIndex, currentCIndex, i9.ExcelManager.NamedCellStyle.Heading2)

                currentRIndex = AddDataTableAndTitle _
                    ("Alunos com ações disciplinares",
                     AcoesDisciplinaresToDataTable(), doc, currentRIndex, currentCIndex, i9.ExcelManager.NamedCellStyle.Heading2)

                doc.AutoFitAllSheetColumns()

                Return doc.AsStream
            End Using

        End Function

        ''' <summary>
        ''' Every table starts in column 1. Returns the last table row plus 2, which leaves one
        ''' empty row before whatever is written next.
        ''' </summary>
        Private Function AddDataTable(dt As DataTable, doc As i9.ExcelManager.PrettyXLSX, rIndex As Integer) As Integer
            Return doc.AddTable _
                (dt, rIndex, 1, i9.ExcelManager.TableStyleType.TableStyleMedium9).EndRowIndex + 2
        End Function

        ''' <summary>
        ''' Writes the title on the given row and the table on the row below; returns the same next
        ''' row that AddDataTable does.
        ''' </summary>
        Private Function AddDataTableAndTitle(title As String, dt As DataTable, doc As i9.ExcelManager.PrettyXLSX,
                                    rIndex As Integer, cIndex As Integer, titleStyle As i9.ExcelManager.NamedCellStyle) As Integer

            ExcelSetTitle(doc, rIndex, cIndex, title, titleStyle)

            rIndex += 1

            Return AddDataTable(dt, doc, rIndex)
        End Function

        ''' <summary>
        ''' Works on a copy so the source table inside DistribuicaoAvaliacoesDisciplina keeps its
        ''' column names. Two columns with the same caption would make the rename throw, since
        ''' column names must be unique within a table.
        ''' </summary>
        Private Function DataTableSetColumnNameFromColumnCaption(dt As DataTable) As DataTable
            Dim newDt = dt.Copy
            For Each dc As DataColumn In newDt.Columns
                dc.ColumnName = dc.Caption
            Next

            Return newDt
        End Function

        Private Sub ExcelSetTitle(doc As i9.ExcelManager.PrettyXLSX, rIndex As Integer, cIndex As Integer, title As String, slStyle As i9.ExcelManager.NamedCellStyle)
            ' Every title gets the same fixed span arguments, whatever the width of the table that
            ' follows.
            doc.SetCellValueWithSpan(rIndex, cIndex, title, 0, 10, slStyle)
        End Sub

        Private Function ExcelSetDescricaoValor(doc As i9.ExcelManager.PrettyXLSX, rindex As Integer, cindex As Integer,
                                      desc As String, valor As String, slHeaderStyle As i9.ExcelManager.NamedCellStyle, headerHAlign As i9.ExcelManager.HorizontalAlignment) As Integer

            ' Short form: no column span and a centered value.
            Return ExcelSetDescricaoValor(doc, rindex, cindex, desc, valor, 0, slHeaderStyle, headerHAlign, True)
        End Function

        ''' <summary>
        ''' Puts the label at rindex and the value directly below it. Returns the value's row, not
        ''' the next free one, so callers add to it before writing again.
        ''' </summary>
        Private Function ExcelSetDescricaoValor(doc As i9.ExcelManager.PrettyXLSX, rindex As Integer, cindex As Integer,
                                      desc As String, valor As String, colSpan As Integer,
                                      slHeaderStyle As i9.ExcelManager.NamedCellStyle, headerHAlign As i9.ExcelManager.HorizontalAlignment, centerValor As Boolean) As Integer

            doc.SetCellValueWithSpan(rindex, cindex, desc, 0, colSpan, slHeaderStyle, headerHAlign)
            rindex += 1

            doc.SetCellValueWithSpan(rindex, cindex, valor, 0, colSpan, centerValor)

            Return rindex
        End Function


        ''' <summary>
        ''' Columns are number, name, measure level, then one per period in Momentos order. Rows
        ''' come from DL54_MedidasNegativas.
        ''' </summary>
        Public Function DL54ToDataTable() As DataTable

            Dim dt = BuildDatatableAluno()
            dt.Columns.Add("Nível da medida")

            For Each m In Me.Momentos
                dt.Columns.Add(m.DesignacaoCurta)
            Next

            For Each medida In Me.DL54_MedidasNegativas

                ' Keeps only the first character of each category description, e.g. descriptions
                ' "Alpha" and "Beta" give "A, B".
                Dim medidas As String = String.Join _
                            (", ", medida.CategoriasMedidas.Select(Function(x) CType(x, DL54_Categoria).Descricao.SafeSubstring(0, 1)))

                Dim newRow = dt.Rows.Add _
                                    (GetNumeroAluno(medida.Aluno), medida.Aluno.Nome, medidas)

                ' Zero-based index of the first period column, after number, name and level.
                Dim colIndex As Integer = 3

                ' Period values are placed by position, so TotalNegativasPeriodo must follow the
                ' same order as Momentos and have no more entries than it, or the write goes past
                ' the last column.
                For Each negativas In medida.TotalNegativasPeriodo
                    ' A negative count is shown as an empty cell instead of a number.
                    newRow(colIndex) = If(negativas.Value < 0, "", negativas.Value)
                    colIndex += 1
                Next
            Next


            Return dt
        End Function

        Public Function DL54AvaliacaoToDataTable() As DataTable

            Dim dt = BuildDatatableAluno()
            dt.Columns.Add("Medidas eficazes")
            dt.Columns.Add("Medidas pouco eficazes")
            dt.Columns.Add("Medidas nada eficazes")

            ' One row per process number. Number, order and name are taken from the group's first
            ' entry, while the three text columns use every entry in the group.
            For Each al In DL54_Avaliacao.GroupBy(Function(x) x.Processo)

                With al.First

                    Dim newRow = dt.Rows.Add _
                                    (GetNumeroAluno(.Processo, .OrdemAluno), .NomeAluno)

                    ' Columns 2–4 are the three effectiveness columns added above, in the same
                    ' order.
                    newRow(2) = DL54AvaliacaoGetStringDisciplinas(DL54_AvaliacaoMedidas.Eficazes, al)
                    newRow(3) = DL54AvaliacaoGetStringDisciplinas(DL54_AvaliacaoMedidas.PoucoEficazes, al)
                    newRow(4) = DL54AvaliacaoGetStringDisciplinas(DL54_AvaliacaoMedidas.NadaEficazes, al)

                End With

            Next

            Return dt
        End Function

        Private Function DL54AvaliacaoGetStringDisciplinas(tipoAval As DL54_AvaliacaoMedidas, avals As IEnumerable(Of DL54_EstatisticaAlunoDisciplinas)) As String

            Dim c As String

            ' Entries are matched on their evaluation type. The disciplines for each type are
            ' joined after Distinct, and a type with no entries gives an empty cell.
            Dim disciplinas = avals.Where(Function(x) x.TipoAvaliacao.IsEqual(tipoAval)).ToList

            If disciplinas.Any Then
                c = String.Join(", ", (From d In disciplinas Select d.GetDisciplinasFormatted(True)).Distinct)
            Else
                c = String.Empty
            End If

            Return c
        End Function

        ''' <summary>
        ''' One row per entry in AlunosAssiduidade. The three columns filter the same absence list
        ''' by limit type, listing each discipline code once.
        ''' </summary>
        Public Function AssiduidadeToDataTable() As DataTable

            Dim dt = BuildDatatableAluno()
            dt.Columns.Add("Disciplinas em que atingiu metade do limite de FI")
            dt.Columns.Add("Disciplinas em que atingiu o limite de FI")
            dt.Columns.Add("Disciplinas em que ultrapassou o limite de FI")

            For Each al In Me.AlunosAssiduidade

                Dim newRow = dt.Rows.Add _
                            (GetNumeroAluno(al.Aluno), al.Aluno.Nome)

                ' Both _Metade and Total entries go to the first column; MaisDe feeds the second
                ' and ExcedeuUm the third. A type with no matches leaves the cell empty.
                newRow(2) = String.Join(", ", (From f In al.Faltas Where f.Tipo = LimiteFaltasTipo._Metade OrElse f.Tipo = LimiteFaltasTipo.Total Select f.DisciplinaSigla).Distinct)
                newRow(3) = String.Join(", ", (From f In al.Faltas Where f.Tipo = LimiteFaltasTipo.MaisDe Select f.DisciplinaSigla).Distinct)
                newRow(4) = String.Join(", ", (From f In al.Faltas Where f.Tipo = LimiteFaltasTipo.ExcedeuUm Select f.DisciplinaSigla).Distinct)

            Next

            Return dt
        End Function

        Public Function NegativasSimultaneasToDataTable() As DataTable

            Dim dt = BuildDatatableAluno()
            dt.Columns.Add("Outras disciplinas com negativa")

            ' The list must be set, since it has no default instance. Each student's other
            ' disciplines are listed once each.
            For Each d In Me.AlunosComNegativa_PT_MAT
                dt.Rows.Add _
                    (GetNumeroAluno(d.Aluno), d.Aluno.Nome, String.Join(", ", d.Disciplinas.Distinct))
            Next

            Return dt
        End Function

        Public Function ComportamentosToDataTable() As DataTable
            Return GetAsDataTable(Me.AlunosComComportamento)
        End Function

        Public Function AcoesDisciplinaresToDataTable() As DataTable
            Return GetAsDataTable(Me.AlunosComAcoesDisciplinares)
        End Function

        ''' <summary>
        ''' Only number and name are filled. An empty list gives a table with just the two headers.
        ''' </summary>
        Private Function GetAsDataTable(students As List(Of Aluno)) As DataTable

            Dim dt As DataTable = BuildDatatableAluno()

            For Each d In students
                dt.Rows.Add _
                    (GetNumeroAluno(d), d.Nome)
            Next

            Return dt
        End Function


        Private Function BuildDatatableAluno() As DataTable
            Dim dt As New DataTable
            dt.Columns.Add("N.º")
            dt.Columns.Add("Aluno")

            Return dt
        End Function

        Public Function GetTruncatedAsString(value As Double?) As String
            If Not value.HasValue Then Return String.Empty
            ' CInt rounds to the nearest integer (ties to even) rather than cutting off, and the
            ' "0.#" format then keeps at most one decimal. Example: 7.456 → 745.6 → 746 → 7.46 →
            ' "7.5".
            Dim truncVal As Double = CInt(value * 100.0) / 100
            Return truncVal.ToString("0.#")
        End Function

        ''' <summary>
        ''' Uses the numbering choice that GetExcel stored.
        ''' </summary>
        Public Function GetNumeroAluno(al As Aluno) As String
            Return GetNumeroAluno(al, _numPautaTurmaProcesso)
        End Function

        ''' <summary>
        ''' Same as above, for callers that only have the process number and class order instead of
        ''' an Aluno.
        ''' </summary>
        Public Function GetNumeroAluno(processo As String, ordem As Integer) As String
            Return GetNumeroAluno(processo, ordem, _numPautaTurmaProcesso)
        End Function

        Public Function GetNumeroAluno(al As Aluno, numPautaTurmaProcesso As Boolean) As String
            ' False gives the class order, converted to text; True gives the process number.
            If Not numPautaTurmaProcesso Then Return al.Ordem
            Return al.Processo
        End Function

        Public Function GetNumeroAluno(processo As String, ordem As Integer, numPautaTurmaProcesso As Boolean) As String
            ' Same rule as the Aluno overload: order when False, process when True.
            If Not numPautaTurmaProcesso Then Return ordem.ToString
            Return processo
        End Function
    End Class


End Namespace
