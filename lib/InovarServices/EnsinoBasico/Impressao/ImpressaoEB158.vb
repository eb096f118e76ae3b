Imports InovarMais.Core.Shared

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>
    ''' The attendance grid of classes over a span of days (EB158): per class, one row per pupil
    ''' (number, name) and one column per day with the lesson times missed that day (faltaaluno,
    ''' justified ones marked "J"), and the pupil's total.
    ''' </summary>
    Friend NotInheritable Class EB158Grelha

        ''' <summary>
        ''' Holds only a shared builder, so the private constructor keeps instances from being
        ''' created.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Builds one day column per date from inicio to fim, then for each distinct class reads
        ''' its pupils and their absences for the span and writes one row per pupil. The day cells
        ''' show that day's summed lesson times, and Total adds them across the span. Sorting
        ''' follows the ordering flags.
        ''' </summary>
        Public Shared Function Gera(nome As String, titulo As String, anoLetivo As Integer, fkTurmas As List(Of Integer), inicio As Date, fim As Date,
                                    numPautaProcesso As Boolean, ordenarAlfabeticamente As Boolean, idRelatorio As String) As Telerik.Reporting.Report
            ' An empty or missing idRelatorio leaves the document named after the report name.
            Dim rpt As New Telerik.Reporting.Report With {.Name = nome, .DocumentName = If(String.IsNullOrEmpty(idRelatorio), nome, idRelatorio)}
            ' The school year is shown as two calendar years, e.g. 2023 becomes "2023/2024".
            rpt.ReportParameters("AnoLetivo").Value = anoLetivo & "/" & (anoLetivo + 1)
            rpt.ReportParameters("Periodo").Value = titulo
            Dim dias As New List(Of Date)
            Dim d = inicio.Date
            ' Both ends are included, with times of day dropped. If fim is before inicio, no day
            ' columns are added and every pupil gets a Total of 0.
            While d <= fim.Date
                dias.Add(d)
                d = d.AddDays(1)
            End While
            Dim dt As New DataTable("Assiduidade")
            dt.Columns.Add("Turma", GetType(String))
            dt.Columns.Add("Numero", GetType(Integer))
            dt.Columns.Add("Aluno", GetType(String))
            For Each dia In dias
                ' Day columns are named dd/MM, and the cells are filled later by that same name.
                ' The names stay unique only while the span is shorter than a year.
                dt.Columns.Add(dia.ToString("dd/MM"), GetType(String))
            Next
            dt.Columns.Add("Total", GetType(Integer))
            Dim ts As New TurmaService
            ' A missing list is treated as empty, and Distinct keeps a repeated class id from
            ' adding its pupils twice.
            For Each pkT In If(fkTurmas, New List(Of Integer)).Distinct()
                Dim nomeTurma = ts.DaNomeTurmaComAno(pkT, True)
                Dim alunos = Db.Q("SELECT m.pk_matricula, coalesce(m.numeroordemturma, 0) AS numero, coalesce(a.numeroprocesso, 0) AS processo, coalesce(a.nome, '') AS nome " &
                                  "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t", "t", pkT).Rows.Cast(Of DataRow)()
                ' Alphabetical order wins over process order. The default is class number, then
                ' name.
                alunos = If(ordenarAlfabeticamente, alunos.OrderBy(Function(r) Db.Str(r, "nome")),
                            If(numPautaProcesso, alunos.OrderBy(Function(r) Db.I(r, "processo")), alunos.OrderBy(Function(r) Db.I(r, "numero")).ThenBy(Function(r) Db.Str(r, "nome"))))
                ' Grouping by enrolment and day gives one row per key, as ToDictionary requires.
                ' Tempos counts a missing value as 1, and justificadas is true only when every
                ' absence of that day is justified.
                Dim faltas = Db.Q("SELECT f.fk_matricula, f.data, sum(coalesce(f.tempos, 1))::int AS tempos, bool_and(coalesce(f.justificada, false)) AS justificadas " &
                                  "FROM faltaaluno f JOIN matricula m ON m.pk_matricula = f.fk_matricula WHERE m.fk_turma = @t AND f.data BETWEEN @i AND @f GROUP BY 1, 2",
                                  "t", pkT, "i", inicio.Date, "f", fim.Date).Rows.Cast(Of DataRow)() _
                                  .ToDictionary(Function(r) Db.I(r, "fk_matricula") & "#" & CDate(r("data")).ToString("yyyyMMdd"))
                For Each a In alunos
                    Dim linha = dt.NewRow()
                    linha("Turma") = nomeTurma
                    ' The Numero column holds the process number instead of the class number when
                    ' numPautaProcesso is set.
                    linha("Numero") = If(numPautaProcesso, Db.I(a, "processo"), Db.I(a, "numero"))
                    linha("Aluno") = Db.Str(a, "nome")
                    Dim total = 0
                    For Each dia In dias
                        Dim f As DataRow = Nothing
                        ' The key must match the one built for the dictionary: enrolment 42 on a
                        ' day d gives "42#" followed by d as yyyyMMdd.
                        If faltas.TryGetValue(Db.I(a, "pk_matricula") & "#" & dia.ToString("yyyyMMdd"), f) Then
                            Dim t = Db.I(f, "tempos")
                            total += t
                            ' For example, 3 lesson times that are all justified show "3J", while
                            ' a mix shows "3". Both kinds count toward Total.
                            linha(dia.ToString("dd/MM")) = t & If(CBool(f("justificadas")), "J", "")
                        Else
                            linha(dia.ToString("dd/MM")) = ""
                        End If
                    Next
                    linha("Total") = total
                    dt.Rows.Add(linha)
                Next
            Next
            rpt.DataSource = dt
            Return rpt
        End Function

    End Class

    ''' <summary>The attendance grid of classes in a month of the school year (EB158).</summary>
    Partial Public Class EB158MES

        Partial Public Class MyData
            Public Property AnoLetivo As Integer
            Public Property FK_Turmas As New List(Of Integer)
            Public Property Formato As DownloadContentType = DownloadContentType.PDF
            ''' <summary>The month (1 to 12); September to December are of the school year's first calendar year, the others of the next.</summary>
            Public Property MesNumero As Integer
            Public Property NumPautaTurmaProcesso As Boolean
            Public Property OrdenarPautaAlfabeticamente As Boolean
            ''' <summary>
            ''' An empty value lets the grid take its document name from the report name.
            ''' </summary>
            Public Property IDRelatorio As String = ""
        End Class

        ''' <summary>The grid of the classes given over every day of the month given.</summary>
        Public Function Imprimir(d As MyData) As Telerik.Reporting.Report
            ' Out-of-range months are clamped, so 0 becomes 1 and 13 becomes 12.
            Dim mes = Math.Min(Math.Max(d.MesNumero, 1), 12)
            ' With AnoLetivo 2023, month 10 falls in 2023 and month 3 in 2024. The lower bound of
            ' 1 keeps the year valid for the Date constructor.
            Dim ano = Math.Max(1, If(mes >= 9, d.AnoLetivo, d.AnoLetivo + 1))
            Dim inicio As New Date(ano, mes, 1)
            ' The end date is the month's last day, found by going one month forward and one day
            ' back. The title is the month name in Portuguese.
            Return EB158Grelha.Gera("EB158", inicio.ToString("MMMM yyyy", New Globalization.CultureInfo("pt-PT")), d.AnoLetivo, d.FK_Turmas, inicio, inicio.AddMonths(1).AddDays(-1),
                                    d.NumPautaTurmaProcesso, d.OrdenarPautaAlfabeticamente, d.IDRelatorio)
        End Function

    End Class

    ''' <summary>The attendance grid of classes between two dates (EB158).</summary>
    Partial Public Class EB158DATAS

        Partial Public Class MyData
            Public Property AnoLetivo As Integer
            Public Property FK_Turmas As New List(Of Integer)
            Public Property Formato As DownloadContentType = DownloadContentType.PDF
            Public Property DataInicio As Date
            Public Property DataTermo As Date
            Public Property NumPautaTurmaProcesso As Boolean
            Public Property OrdenarPautaAlfabeticamente As Boolean
            Public Property IDRelatorio As String = ""
        End Class

        ''' <summary>The grid of the classes given over every day from DataInicio to DataTermo.</summary>
        Public Function Imprimir(d As MyData) As Telerik.Reporting.Report
            ' The title joins both dates as "dd-MM-yyyy a dd-MM-yyyy".
            Return EB158Grelha.Gera("EB158", d.DataInicio.ToString("dd-MM-yyyy") & " a " & d.DataTermo.ToString("dd-MM-yyyy"), d.AnoLetivo, d.FK_Turmas, d.DataInicio, d.DataTermo,
                                    d.NumPautaTurmaProcesso, d.OrdenarPautaAlfabeticamente, d.IDRelatorio)
        End Function

    End Class

End Namespace
