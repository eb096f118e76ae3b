' Computes descriptive grade statistics for a group of students in one period and sets class-level
' figures beside year-level figures. The TotaisMedias constructor reads the period's numeric
' grades into an array. From that array it derives the mean, deviation, extremes, median, mode and
' quartiles. It also computes a second mean that skips the subjects named by
' DW.Utils.NomeDisciplinasMoral. TotaisMediasAnoTurma holds two such sets and compares their
' means.
Imports DW
Imports InovarMais.Core.Extensions.Statistical

Namespace RelatorioEstatisticoTurmaAtas
    Public Class TotaisMediasAnoTurma
        Public Sub New()
            Me.Ano = New TotaisMedias()
            Me.Turma = New TotaisMedias()
        End Sub

        Public Property Ano As TotaisMedias

        Public Property Turma As TotaisMedias

        ''' <summary>
        ''' This is positive when the class averages above the year. For example, a class mean of
        ''' 14.2 and a year mean of 13.5 give 0.7.
        ''' </summary>
        Public ReadOnly Property Desvio As Double
            Get
                Return Me.Turma.Media - Me.Ano.Media
            End Get
        End Property
    End Class

    Public Class TotaisMedias
        Public Property TotalAlunos As Integer

        Public Property Media As Double

        Public Property MediaSemEMR As Double

        Public Property Moda As Double

        Public Property Desvio As Double

        Public Property Mediana As Double

        Public Property Maximo As Double

        Public Property Minimo As Double

        Public Property Quartil1 As Double

        Public Property Quartil3 As Double

        Public Sub New()
        End Sub

        Public Sub New(alunos As List(Of DW.Entities.Student), p As PeriodsEnum)
            Dim total As Integer = alunos.CountDistinct()
            Dim notas() As Double = alunos.GetNotasNumericasToArray(p)

            Me.TotalAlunos = total
            Me.Media = notas.Mean()
            Me.Desvio = notas.StandardDeviation()
            ' LINQ Max and Min throw on an empty grade array, so 0 is kept then.
            Me.Maximo = If(notas.Length > 0, notas.Max(), 0)
            Me.Minimo = If(notas.Length > 0, notas.Min(), 0)
            Me.Mediana = notas.Median()
            ' When no mode is found, FirstOrDefault yields 0.
            Me.Moda = notas.Modes().FirstOrDefault()
            Me.Quartil1 = notas.OrderBy(Function(x) x).LowerQuartile()
            Me.Quartil3 = notas.OrderBy(Function(x) x).UpperQuartile()

            Dim disciplinasMoral As List(Of String) = DW.Utils.NomeDisciplinasMoral()
            ' This mean is computed again from the students rather than from the notas array, with
            ' the excluded subject names passed as an array.
            Me.MediaSemEMR = alunos.MediaNotasNumericasIgnoraDisciplinas(p, disciplinasMoral.ToArray)
        End Sub
    End Class
End Namespace
