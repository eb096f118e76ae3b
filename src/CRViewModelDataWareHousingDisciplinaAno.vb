Imports DW
Imports DW.Entities

''' <summary>
''' The statistics of chosen subjects across the school years of each cycle at the end of a period
''' (EB135d): for each cycle, each year's grades of each subject by grade band, its success and
''' failure, and a chart of the bands. The whole warehouse of the school year is read.
''' </summary>
Public Class CRViewModelDataWareHousingDisciplinaAno
    Inherits CRViewModelDataWareHousingBase

    ''' <summary>The qualitative bands of the first cycle.</summary>
    Public Property intervalosNotas1Ciclo As List(Of InovarServices.ClassesNotas)
    ''' <summary>The bands of the grades 1 to 5 (second and third cycles).</summary>
    Public Property intervalosNotasbasico As List(Of InovarServices.ClassesNotas)
    ''' <summary>The bands of the grades 0 to 20 (secondary).</summary>
    Public Property intervalosNotasSecundario As List(Of InovarServices.ClassesNotas)

    Public Sub New(tipoEnsino As DW.TipoEnsino, anoLetivo As Integer, p As PeriodoEB135, escolaAcores As Boolean, nif As String)
        MyBase.New(tipoEnsino, New LevelEnum() {}, Nothing, anoLetivo, p, escolaAcores, nif)
        intervalosNotas1Ciclo = InovarServices.ClassesNotas.GetNotasPrimeiroCiclo
        intervalosNotasbasico = InovarServices.DataWareHouseLoader.GetCorrespondenciaNotas(True)
        intervalosNotasSecundario = InovarServices.DataWareHouseLoader.GetCorrespondenciaNotas(False)
    End Sub

    Public Function GetAnoLetivoString() As String
        Return AnoLetivo & "/" & (AnoLetivo + 1)
    End Function

    ''' <summary>The regular school years of a cycle, and sets the cycle's grade bands as the current ones.</summary>
    Private Function AnosDoCiclo(nivel As DW.NivelDeEnsino) As List(Of LevelEnum)
        Select Case nivel
            Case DW.NivelDeEnsino.PrimeiroCiclo
                SetIntervalosNotas(intervalosNotas1Ciclo, False)
            Case DW.NivelDeEnsino.Secundario
                SetIntervalosNotas(intervalosNotasSecundario, True)
            Case Else
                SetIntervalosNotas(intervalosNotasbasico, True)
        End Select
        Return LevelEnum.All.Where(Function(x) x.NivelDeEnsino = nivel AndAlso Not LevelEnum.AnosCEF.Contains(x) AndAlso Not LevelEnum.AnosVocacional.Contains(x) AndAlso x.ID < 100).ToList()
    End Function

    ''' <summary>The chosen subjects that a year teaches, in the order chosen.</summary>
    Private Function DisciplinasDoAno(lvl As LevelEnum, disciplinas As String()) As List(Of String)
        Return disciplinas.Where(Function(d) IsDisciplinaDoAno(lvl, d)).ToList()
    End Function

    ''' <summary>One row per year and chosen subject of the cycle: the number of grades in each of the five bands, the mean (on the first cycle the share of positive grades), and the lessons and absences.</summary>
    Public Function GetSub(nivel As DW.NivelDeEnsino, disciplinas As String()) As DataTable
        Dim anos = AnosDoCiclo(nivel)
        Dim r As DataTable = Nothing
        For Each lvl In anos
            Dim ds = DisciplinasDoAno(lvl, disciplinas)
            Dim dt = GetAvaliacoesPorGama(ds, GetTurmas(lvl).Select(Function(x) x.ID).ToList(), GetAlunosAnoInscritosComNotas(lvl), nivel = DW.NivelDeEnsino.PrimeiroCiclo)
            dt.Columns.Add("Ano", GetType(String)).SetOrdinal(0)
            For Each row As DataRow In dt.Rows
                row("Ano") = lvl.NomeReduzido
            Next
            If r Is Nothing Then r = dt.Clone()
            For Each row As DataRow In dt.Rows
                r.ImportRow(row)
            Next
        Next
        If r Is Nothing Then
            r = GetAvaliacoesPorGama(New List(Of String), New List(Of String), New List(Of Student), False)
            r.Columns.Add("Ano", GetType(String)).SetOrdinal(0)
        End If
        Return r
    End Function

    ''' <summary>PercentClassif1 to PercentClassif5: the share of the cycle's grades of the chosen subjects in each band; TotalAlunos: the students counted.</summary>
    Public Function GetSubTotais(nivel As DW.NivelDeEnsino, disciplinas As String()) As Dictionary(Of String, String)
        Dim anos = AnosDoCiclo(nivel)
        Dim alunos = anos.SelectMany(Function(l) GetAlunosAnoInscritosComNotas(l)).ToList()
        Dim totais(4) As Integer
        For Each lvl In anos
            Dim ds = DisciplinasDoAno(lvl, disciplinas)
            Dim doAno = GetAlunosAnoInscritosComNotas(lvl)
            For i = 0 To 4
                Dim gama = intervalosNotas(i).Gama.ToArray()
                totais(i) += ds.Sum(Function(d) doAno.ContaTotalNotas(Periodo, d, gama))
            Next
        Next
        Dim soma = totais.Sum()
        Dim r As New Dictionary(Of String, String)
        For i = 0 To 4
            r("PercentClassif" & (i + 1)) = DW.Utils.Percent(totais(i), soma).ToString("0.00")
        Next
        r("TotalAlunos") = alunos.CountDistinct().ToString()
        Return r
    End Function

    ''' <summary>One row per year and chosen subject of the cycle with its failures (negative grades) and successes (merit grades).</summary>
    Public Function GetDAD3(nivel As DW.NivelDeEnsino, disciplinas As String()) As DataTable
        Dim anos = AnosDoCiclo(nivel)
        Dim r As DataTable = Nothing
        For Each lvl In anos
            Dim dt = GetSucessoInsucesso(DisciplinasDoAno(lvl, disciplinas), GetAlunosAnoInscritosComNotas(lvl))
            dt.Columns.Add("Ano", GetType(String)).SetOrdinal(0)
            For Each row As DataRow In dt.Rows
                row("Ano") = lvl.NomeReduzido
            Next
            If r Is Nothing Then r = dt.Clone()
            For Each row As DataRow In dt.Rows
                r.ImportRow(row)
            Next
        Next
        Return If(r, New DataTable())
    End Function

    ''' <summary>Whether to hide the chart (no grade of the chosen subjects in the cycle) and the chart of the bands by year and subject.</summary>
    Public Function GetChart(nivel As DW.NivelDeEnsino, disciplinas As String()) As Tuple(Of Boolean, Byte())
        Dim anos = AnosDoCiclo(nivel)
        Dim legendas As New List(Of String)
        Dim series As New List(Of List(Of Double))
        For i = 0 To 4
            series.Add(New List(Of Double))
        Next
        For Each lvl In anos
            Dim doAno = GetAlunosAnoInscritosComNotas(lvl)
            For Each d In DisciplinasDoAno(lvl, disciplinas)
                If doAno.ContaTotalNotas(Periodo, d, _todasNotas) = 0 Then Continue For
                legendas.Add(lvl.NomeReduzido & " " & d)
                For i = 0 To 4
                    series(i).Add(Math.Round(doAno.PercentagemNotas(d, Periodo, intervalosNotas(i).Gama.ToArray(), _todasNotas), 2))
                Next
            Next
        Next
        Dim chart As New InovarMais.Core.Charts.BarChart("", 710, 500)
        If legendas.Count = 0 Then Return Tuple.Create(True, chart.ToByteArray())
        chart.StackSeries = True
        chart.SetColumnLegends(legendas)
        Dim cores = {System.Drawing.Color.Red, System.Drawing.Color.Orange, System.Drawing.Color.Yellow, System.Drawing.Color.LightGreen, System.Drawing.Color.Green}
        For i = 0 To 4
            Dim gama = intervalosNotas(i).Gama
            chart.AddValueSeries(gama.First() & "-" & gama.Last(), series(i), cores(i))
        Next
        chart.Generate()
        Return Tuple.Create(False, chart.ToByteArray())
    End Function

End Class
