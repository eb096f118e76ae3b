' Builds an Excel workbook of per-subject grade statistics for secondary classes, one sheet per
' year and class, then sends it as a download or publishes it on the bus. The assessment columns
' come from the correspondence list that DataWareHouseMemoryCache returns for level Y10. As a
' result, every sheet has the same column pairs in that list's order, whether or not a class has
' values for them. Print(send) switches the delivery path for one run.
Imports i9.ExcelManager
Imports i9.ExcelManager.PrettyXLSX
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.StudentsBox
Imports InovarMais.Core.Web.Controls

Public Class EXSecundario : Inherits ButtonReport : Implements IAmReportButton
    Public Sub New()
        ButtonText = "EXT"
        ButtonToolTip = "Exportação excel."
        setActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' True sends a download at the end of MakeTables, False publishes on the bus; only Print(send)
    ''' sets False.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Bytes of the last generated xlsx workbook, exposed through PDF.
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
    ''' Resets to True afterwards so the next parameterless Print sends the file again.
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
            ' Every ReportDataNeeded value maps to False, since rows come from the session list.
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
        ' Fetched once per run and shared by every sheet, so header and value columns follow the
        ' same list order.
        Dim listProvas = DataWareHouseMemoryCache.GetCorrespondencia(DW.LevelEnum.Y10)
        Dim ret As Dictionary(Of String, List(Of Cell())) = New Dictionary(Of String, List(Of Cell()))
        Dim provas As List(Of String) = New List(Of String)
        Dim listExport As List(Of LinhaQuadroEstatisticaDisciplinaSecundario) = SessionHelperGraficosTelerik.DisciplinaTurmaSecundario
        ' Each distinct year and class pair becomes one sheet; the "#" join is split back into
        ' class (index 1) and year (index 0).
        Dim listTurmas = (From x In listExport Select x.Year + "#" + x.Classe).Distinct
        Using pretty As New PrettyXLSX
            For Each turma In listTurmas
                Dim listSheet As List(Of Cell()) = New List(Of Cell())
                Dim classSheet As String = turma.Split("#")(1)
                Dim yearSheet As String = turma.Split("#")(0)
                Dim cellTurmasRadical As List(Of String) = New List(Of String)

                Dim listTurma = listExport.Where(Function(x) x.Classe = classSheet AndAlso x.Year = yearSheet).ToList

                Dim rowtop = New List(Of Cell)

                rowtop.Add(New Cell("Ano"))
                rowtop.Add(New Cell("Turma"))
                rowtop.Add(New Cell("Disciplina"))
                rowtop.Add(New Cell("T.Alunos"))
                rowtop.Add(New Cell("T.Pos"))
                rowtop.Add(New Cell("% Pos"))
                rowtop.Add(New Cell("T.Neg"))
                rowtop.Add(New Cell("% Neg"))

                ' Header columns use each entry's Nome, while values below are looked up by its
                ' Ordem, so the two fields must correspond.
                For Each prova In listProvas
                    rowtop.Add(New Cell(prova.Nome))
                    rowtop.Add(New Cell("% " + prova.Nome))
                Next
                listSheet.Add(rowtop.ToArray)

                For Each row In listTurma
                    Dim newRow = (New Cell() {
                        New Cell(row.Year), New Cell(row.Classe),
                        New Cell(row.Discipline), New Cell(row.NumAlunos),
                        New Cell(row.NumPositives), New Cell(row.PerPositives),
                        New Cell(row.NumNegatives), New Cell(row.PerNegatives)
                    }).ToList
                    For Each prova In listProvas
                        ' Total is the sum of all lRates values in the row and is the base for
                        ' every percentage; e.g. {1:2, 2:6} gives Total 8, so entry 1 shows 2 and
                        ' 25.00.
                        Dim Total = row.lRates.Values.Sum(Function(x) x)
                        ' A missing Ordem yields the fallback 0 passed to Try, keeping every row
                        ' as wide as the header.
                        Dim val = row.lRates.Try(prova.Ordem, 0)
                        newRow.Add(New Cell(val))
                        newRow.Add(New Cell(Percent(val, Total)))
                    Next
                    listSheet.Add(newRow.ToArray)
                Next
                pretty.AddShet(listSheet, yearSheet + " - " + classSheet, 10)
                ret(turma) = listSheet
            Next

            _pdf = pretty.AsByteArray
            ' _pdf keeps the bytes on both paths; the bus message carries the session id and xlsx
            ' content type.
            If _send Then SendFile(_pdf, "Excel.xlsx") Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Excel", ".xlsx", InovarMais.Core.Shared.DownloadContentType.xlsx))
        End Using
    End Sub

    ''' <summary>
    ''' Returns two-decimal text; a zero divisor gives 0 in that format, and / produces a Double, so
    ''' 2 of 3 gives 66.67.
    ''' </summary>
    Function Percent(dividendo As Integer, divisor As Integer) As String
        If divisor = 0 Then
            Return 0.ToString("0.00")
        End If
        Return (dividendo / divisor * 100).ToString("0.00")
    End Function

End Class
