' Builds the report tables and the chart for one school year's grades by subject, on top of the
' shared data-warehouse base class. The constructor has to run first: it picks the grade bands
' (`intervalosNotas`) and the primary-cycle flag that the table builders later read. Each
' `GetDAD*`, statistics or chart method gathers subject names, class IDs and graded students for a
' level, then hands them to a base-class builder. The statistics table and its rows share the
' fixed width set by `NumeroMaximoDeDisciplinas`.
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Extensions.Statistical
Imports InovarServices.BO.DataWareHousingForReports
Imports InovarServices
Imports DW
Imports DW.Entities
Imports InovarMais.Core.Shared
Imports InovarMais.Core
Imports System.Security.Cryptography.X509Certificates
Imports System.Data
Imports DW.DB

Public Class CRViewModelDataWareHousingAnoDisciplina
    Inherits CRViewModelDataWareHousingBase

    Public Property su

    ''' <summary>
    ''' Fixes the width of the statistics table: the label column, 12 + 1 subject columns and a
    ''' final overall column, 15 in all.
    ''' </summary>
    Dim NumeroMaximoDeDisciplinas As Integer = 12

    ''' <summary>
    ''' Set only by the constructor, and passed by `GetDAD1` so the band table is built the
    ''' primary-cycle way.
    ''' </summary>
    Dim _isPrimeiroCiclo As Boolean = False

    Public Sub New(ByVal tipoEnsino As DW.TipoEnsino, ByVal l As LevelEnum, ByVal anoLetivo As Integer, ByVal p As PeriodoEB135, ByVal escolaAcores As Boolean, ByVal nif As String)
        MyBase.New(tipoensino, {l}, l, anoLetivo, p, escolaAcores, nif)
        su = New InovarServices.GLOBAL_.UtilService

        ' Primary cycle takes its bands from the primary-cycle grade classes with the flag False.
        ' Other levels load a grade correspondence, asking for the basic-school scale when the
        ' year is not a secondary year.
        If Level.NivelDeEnsino.Equals(NivelDeEnsino.PrimeiroCiclo) Then
            _isPrimeiroCiclo = True
            SetIntervalosNotas(InovarServices.ClassesNotas.GetNotasPrimeiroCiclo, False)
        Else
            Dim correspondencia = DataWareHouseLoader.GetCorrespondenciaNotas(Not LevelEnum.AnosSecundario.Contains(l))
            SetIntervalosNotas(correspondencia, True)
        End If

        ' The DL54 statistics follow the teaching type: secondary uses the secondary item and
        ' every other type uses the basic one.
        InitEstatDL54ByAno(If(tipoensino = DW.TipoEnsino.Secundario, AppItem.DL54Secundario, AppItem.DL54Basico))

    End Sub

    Public Shadows Function GetAno() As String
        Return Level.NomeReduzido
    End Function

    Function GetIdsTurmas(ByVal level As LevelEnum) As List(Of String)
        ' Several student records can point to the same class, so classes are reduced to one entry
        ' per ID.
        Return GetTurmas(level).Distinct(Function(x) x.ID).ToList
    End Function

    Function GetNomeTurma(ByVal idTurma As Integer, ByVal tipoEnsino As DW.TipoEnsino) As String
        Return Armazem.GetNomeTurma(idTurma, tipoEnsino)
    End Function

    Function GetDAD1(ByVal level As LevelEnum) As DataTable
        Dim disciplinas = GEtNomesDisciplinas(level)
        Dim turmas = GetIdsTurmas(level)
        Dim alunos = GetAlunosAnoInscritosComNotas(level)
        Return GetAvaliacoesPorGama(disciplinas, turmas, alunos, _isPrimeiroCiclo)
    End Function

    ''' <summary>
    ''' Returns a single row of text cells. When the period has no numeric grades, the mean falls
    ''' back to zero and shows as "0.00".
    ''' </summary>
    Function GetDAD2(ByVal level As LevelEnum) As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("NotaUm", GetType(String))
        dt.Columns.Add("NotaUDois", GetType(String))
        dt.Columns.Add("NotaTres", GetType(String))
        dt.Columns.Add("NotaQuatro", GetType(String))
        dt.Columns.Add("NotaCinco", GetType(String))
        dt.Columns.Add("Media", GetType(String))
        Dim alunos = GetAlunosAnoInscritosComNotas(level)

        ' This needs at least five grade bands in intervalosNotas. The last column is the mean of
        ' all numeric grades for the period.
        dt.Rows.Add(alunos.PercentagemNotas(Periodo, intervalosNotas(0).Gama.ToArray, _todasNotas).ToString("0.00"),
                    alunos.PercentagemNotas(Periodo, intervalosNotas(1).Gama.ToArray, _todasNotas).ToString("0.00"),
                    alunos.PercentagemNotas(Periodo, intervalosNotas(2).Gama.ToArray, _todasNotas).ToString("0.00"),
                    alunos.PercentagemNotas(Periodo, intervalosNotas(3).Gama.ToArray, _todasNotas).ToString("0.00"),
                    alunos.PercentagemNotas(Periodo, intervalosNotas(4).Gama.ToArray, _todasNotas).ToString("0.00"),
                    If(alunos.GetNotasNumericasToArray(Periodo).Any, Average.Mean(alunos.GetNotasNumericasToArray(Periodo)), New Double).ToString("0.00")
                    )

        Return dt
    End Function

    Function GetDAD3(ByVal level As LevelEnum) As DataTable
        Return GetSucessoInsucesso(GetNomesDisciplinas(level), GetAlunosAnoInscritosComNotas(level))
    End Function

    ''' <summary>
    ''' Rows always come in the same order: mean, mode, standard deviation, minimum, lower quartile,
    ''' median, upper quartile and maximum. Subject names and the table come from the same
    ''' arguments, so row width matches the columns.
    ''' </summary>
    Function GetGtatistcsDAAno(ByVal numeroDeElementosParaIgnorar As Integer, ByVal level As LevelEnum) As DataTable
        Dim dt = BuildDataTable(numeroDeElementosParaIgnorar, level)
        Dim Disciplinas = GetNomesDisciplinas(level, numeroDeElementosParaIgnorar, NumeroMaximoDeDisciplinas)
        Dim minv_alunos = GetAlunosAnoInscritosComNotas(level)
        dt.Rows.Add(CriaLinhaIndicadorEstatistico("Média", AddressOf Average.Mean, Disciplinas, minv_alunos))

        Dim stats_moda As New List(Of String)
        stats_moda.Add("Moda")
        For Each d In Disciplinas
            Dim notas = minv_alunos.GetNotasNumericasToArray(Periodo, d)
            ' A subject with no grades shows 0. Otherwise the first mode returned for the
            ' ascending grades is used, added without number formatting.
            Dim m = If(Not notas.Any, New Double, notas.OrderBy(Function(x) x).Modes.FirstOrDefault)
            stats_moda.Add(m)
        Next
        TrancaCamposVazios15(stats_moda)
        Dim notasd As Double() = minv_alunos.GetNotasNumericasToArray(Periodo)
        Dim moda = If(notasd.Any, notasd.OrderBy(Function(x) x).Modes.FirstOrDefault, New Double)
        stats_moda.Add(moda.ToString("0.00"))
        dt.Rows.Add(stats_moda.ToArray)

        dt.Rows.Add(CriaLinhaIndicadorEstatistico("Desvio padrão", AddressOf Spread.StandardDeviation, Disciplinas, minv_alunos))
        dt.Rows.Add(CriaLinhaIndicadorEstatistico("Mínimo", AddressOf Enumerable.Min, Disciplinas, minv_alunos))
        dt.Rows.Add(CriaLinhaIndicadorEstatistico("1.º quartil", AddressOf Quartiles.LowerQuartile, Disciplinas, minv_alunos))
        dt.Rows.Add(CriaLinhaIndicadorEstatistico("Mediana", AddressOf Average.Median, Disciplinas, minv_alunos))
        dt.Rows.Add(CriaLinhaIndicadorEstatistico("3.º quartil", AddressOf Quartiles.UpperQuartile, Disciplinas, minv_alunos))
        dt.Rows.Add(CriaLinhaIndicadorEstatistico("Máximo", AddressOf Enumerable.Max, Disciplinas, minv_alunos))
        Return dt

    End Function

    ''' <summary>
    ''' Pads with blanks to 14 entries, one label plus 13 subject cells. For example, label plus 10
    ''' subjects gives 11 entries, so three blanks are added. The caller then appends the overall
    ''' value as the 15th cell.
    ''' </summary>
    Sub TrancaCamposVazios15(ByRef l As List(Of String))
        While l.Count < NumeroMaximoDeDisciplinas + 2
            l.Add("")
        End While
    End Sub

    ''' <summary>
    ''' Applies `a` to each subject's grades, sorted ascending, and then to all grades of the period
    ''' together. An empty set gives 0. For example, grades 3, 4 and 5 with the mean give 4. Subject
    ''' cells are unformatted; only the last cell uses "0.00".
    ''' </summary>
    Function CriaLinhaIndicadorEstatistico(ByVal agregacao As String, ByVal a As Func(Of IEnumerable(Of Double), Double), ByVal disciplinas As List(Of String), ByVal alunos As List(Of Student)) As String()
        Dim l As New List(Of String)
        l.Add(agregacao)
        For Each d In disciplinas
            Dim notas As Double() = alunos.GetNotasNumericasToArray(Periodo, d)
            Dim tempo As Double = If(notas.Any, a.Invoke(notas.OrderBy(Function(x) x).ToList), New Double)
            l.Add(tempo)
        Next
        TrancaCamposVazios15(l)

        Dim notasd As Double() = alunos.GetNotasNumericasToArray(Periodo)
        Dim media As Double = If(notasd.Any, a.Invoke(notasd.OrderBy(Function(x) x).ToList), New Double)

        l.Add(media.ToString("0.00"))
        Return l.ToArray
    End Function

    Public Function BuildDataTable(ByVal numeroDeElementosParaIgnorar As Integer, ByVal l As LevelEnum) As DataTable
        Dim dt As New System.Data.DataTable()
        Dim level_bo = LevelEnum.Y12

        dt.Columns.Add("Aluno", GetType(String))

        Dim disciplinas = GetNomesDisciplinas(l, numeroDeElementosParaIgnorar, NumeroMaximoDeDisciplinas)

        Dim count_disc = disciplinas.Count

        ' Real subjects get Double columns. The padding columns are String, so the blank cells
        ' added by `TrancaCamposVazios15` can be stored in them.
        For i = 1 To count_disc
            dt.Columns.Add("NotaDisc" & i, GetType(System.Double))
        Next

        For i = count_disc + 1 To NumeroMaximoDeDisciplinas + 1
            dt.Columns.Add("NotaDisc" & i, GetType(System.String))
        Next

        dt.Columns.Add("Media", GetType(System.Double))

        Return dt
    End Function


    ''' <summary>
    ''' Unlike the statistics table, the chart uses the full subject list for the level, with
    ''' nothing skipped or capped.
    ''' </summary>
    Function GetChart(ByVal level As LevelEnum) As Byte()
        Dim alunos = GetAlunosAnoInscritosComNotas(level)

        Dim disciplinas = GetNomesDisciplinas(level)

        Return GetGraficoIntervaloNotasPorDisciplina(Disciplinas, alunos)

    End Function

End Class
