' Builds an Excel workbook of per-subject grade statistics for basic-education classes, then sends
' it as a download or publishes it on the bus. MakeTables groups the session's subject rows by
' year and class and writes one sheet per group. Each sheet has fixed statistic columns, plus a
' count and percentage pair for each assessment key used in that group. Print(send) switches the
' delivery path for a single run. The generated bytes remain readable through PDF.
Imports i9.ExcelManager
Imports i9.ExcelManager.PrettyXLSX
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.StudentsBox
Imports InovarMais.Core.Web.Controls


Public Class EXBasico : Inherits ButtonReport : Implements IAmReportButton
    Public Sub New()
        ButtonText = "EXT"
        ButtonToolTip = "Exportação excel."
        setActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Chooses delivery at the end of MakeTables: True sends a download, False publishes on the
    ''' bus; only Print(send) sets it to False.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the xlsx bytes of the last generated workbook; Nothing before the first run.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Restores True afterwards so a later parameterless Print again sends the file.
    ''' </summary>
    Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub
    '''<summary>Niveis de ensino onde esta seccao eh utilizavel.</summary>
    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    ''' <summary>
    ''' Dados que esse relatório precisa ter carregado antes de gerar.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value maps to False, since MakeTables reads its rows from the
            ' session list.
            Dim ret = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each key In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(key) = False
            Next
            Return ret
        End Get
    End Property

    Private Sub Print()
        makeTables()
    End Sub


    Private Sub MakeTables()
        Dim ret As Dictionary(Of String, List(Of Cell())) = New Dictionary(Of String, List(Of Cell()))
        Dim provas As List(Of String) = New List(Of String)
        Dim listExport As List(Of LinhaQuadroEstatisticaDiscipline) = SessionHelperGraficosTelerik.DisciplinaTurmaBasico

        ' Year and class are joined into one key so each distinct pair gets its own sheet;
        ' splitting on "#" gives the year at index 0 and the class at index 1.
        Dim listTurmas = (From x In listExport Select x.Year + "#" + x.Classe).Distinct
        Using pretty As New PrettyXLSX
            For Each turma In listTurmas
                Dim listSheet As List(Of Cell()) = New List(Of Cell())
                Dim classSheet As String = turma.Split("#")(1)
                Dim yearSheet As String = turma.Split("#")(0)
                Dim cellTurmasRadical As List(Of String) = New List(Of String)
                ' provas is reused across classes, so it is cleared to keep one sheet's columns
                ' out of the next.
                provas.Clear()

                '----> Construi Cabeçalho
                Dim listTurma = listExport.Where(Function(x) x.Classe = classSheet AndAlso x.Year = yearSheet).ToList
                For Each row In listTurma
                    For Each key In row.lRates
                        ' A key becomes a column only if some row of this class has a value above
                        ' zero for it; Contains stops duplicates.
                        If Not provas.Contains(key.Key) AndAlso listTurma.FindAll(Function(f) f.lRates.ContainsKey(key.Key) AndAlso f.lRates(key.Key) > 0).Count <> 0 Then
                            provas.Add(key.Key)
                        End If
                    Next
                Next

                Dim rowtop = New List(Of Cell)

                rowtop.Add(New Cell("Ano"))
                rowtop.Add(New Cell("Turma"))
                rowtop.Add(New Cell("Disciplina"))
                rowtop.Add(New Cell("T.Alunos"))
                rowtop.Add(New Cell("T.Pos"))
                rowtop.Add(New Cell("% Pos"))
                rowtop.Add(New Cell("T.Neg"))
                rowtop.Add(New Cell("% Neg"))

                ' Columns are sorted by name, and the row loop uses the same order so each value
                ' sits under its header.
                For Each prova In provas.OrderBy(Function(x) x)
                    rowtop.Add(New Cell(prova))
                    rowtop.Add(New Cell("% " + prova))
                Next
                listSheet.Add(rowtop.ToArray)

                For Each row In listTurma
                    Dim newRow = (New Cell() {
                        New Cell(row.Year), New Cell(row.Classe),
                        New Cell(row.Discipline), New Cell(row.NumAlunos),
                        New Cell(row.NumPositives), New Cell(row.PerPositives),
                        New Cell(row.NumNegatives), New Cell(row.PercNegatives)
                    }).ToList
                    For Each key In provas.OrderBy(Function(x) x)
                        ' Total sums every lRates value of the row, including keys not shown as
                        ' columns; e.g. {A:3, B:1} gives Total 4, so A shows 3 and 75.00.
                        Dim Total = row.lRates.Values.Sum(Function(x) x)
                        ' A missing key yields the fallback 0 passed to Try, keeping the row as
                        ' wide as the header.
                        Dim val = row.lRates.Try(key, 0)
                        newRow.Add(New Cell(val))
                        newRow.Add(New Cell(Percent(val, Total)))
                    Next
                    listSheet.Add(newRow.ToArray)
                Next
                pretty.AddShet(listSheet, yearSheet + " - " + classSheet, 10)
                ret(turma) = listSheet
            Next

            _pdf = pretty.AsByteArray
            ' _pdf keeps the bytes whichever path is taken; publishing tags them with the session
            ' id and xlsx content type.
            If _send Then SendFile(_pdf, "Excel.xlsx") Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Excel", ".xlsx", InovarMais.Core.Shared.DownloadContentType.xlsx))
        End Using
    End Sub

    ''' <summary>
    ''' Returns two-decimal text; a zero divisor returns 0 in that format instead of dividing. The /
    ''' operator yields a Double, so 1 of 3 gives 33.33.
    ''' </summary>
    Function Percent(dividendo As Integer, divisor As Integer) As String
        If divisor = 0 Then
            Return 0.ToString("0.00")
        End If
        Return (dividendo / divisor * 100).ToString("0.00")
    End Function

End Class
