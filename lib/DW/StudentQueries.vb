Imports System.Runtime.CompilerServices
Imports DW.Entities

Namespace DW.Entities

    Partial Public Class Student

        ''' <summary>
        ''' The lessons missed in the subject (and, when given, its module) between the dates, of
        ''' the kinds given.
        ''' </summary>
        Public Function CountAbsences(disciplina As Disciplina, inicio As Date, fim As Date, tipos As AbsenceTypeEnum(), codModulo As String) As Integer
            Return Faltas.Where(Function(f) f.Disciplina = disciplina.Nome AndAlso (codModulo Is Nothing OrElse f.Modulo = codModulo) AndAlso
                                    f.Data >= inicio AndAlso f.Data <= fim AndAlso tipos.Contains(f.Tipo)).Sum(Function(f) f.Tempos)
        End Function

    End Class

End Namespace

Namespace DW

    Public Module StudentGradeExtensions

        ''' <summary>The students with exactly total grades among notas in the period.</summary>
        <Extension>
        Public Function ComTotalNotasIgualA(alunos As IEnumerable(Of Student), p As PeriodsEnum, total As Integer, notas As String()) As List(Of Student)
            Return alunos.Where(Function(x) x.ContaNotas(p, notas) = total).ToList()
        End Function

        ''' <summary>The students with more than total grades among notas in the period.</summary>
        <Extension>
        Public Function ComTotalNotasSuperiorA(alunos As IEnumerable(Of Student), p As PeriodsEnum, total As Integer, notas As String()) As List(Of Student)
            Return alunos.Where(Function(x) x.ContaNotas(p, notas) > total).ToList()
        End Function

    End Module

End Namespace

Namespace DW

    ''' <summary>The schooling (habilitações literárias) of the students' parents and guardians, from dw_aluno_habilitacao.</summary>
    Public Module Habilitacoes

        ''' <summary>Whose schooling: the father, the mother or the guardian (the value of dw_aluno_habilitacao.parente).</summary>
        Public Enum ParenteHabilitacao
            Pai
            Mae
            EncarregadoEducacao
        End Enum

        ''' <summary>
        ''' The schooling of the parent of each student (by the student's key) that has one, and the
        ''' order of each schooling level (dw_habilitacao.ordem; levels without one go last).
        ''' </summary>
        <Extension>
        Public Function HabilitacoesDe(alunos As IEnumerable(Of Student), parente As ParenteHabilitacao) As Dictionary(Of Integer, Tuple(Of String, Integer))
            Dim ids = alunos.Select(Function(x) x.Id).Distinct().ToArray()
            Dim r As New Dictionary(Of Integer, Tuple(Of String, Integer))
            If ids.Length = 0 Then Return r
            For Each row As DataRow In DwSql.Q("SELECT ah.id_aluno, ah.habilitacao, coalesce(h.ordem, 2147483647) AS ordem FROM dw_aluno_habilitacao ah " &
                                               "LEFT JOIN dw_habilitacao h ON h.nome = ah.habilitacao WHERE ah.parente = @p AND ah.id_aluno = ANY(@ids)",
                                               "p", parente.ToString(), "ids", ids).Rows
                r(DwSql.Int(row, "id_aluno")) = Tuple.Create(DwSql.Str(row, "habilitacao"), DwSql.Int(row, "ordem"))
            Next
            Return r
        End Function

    End Module

End Namespace

Namespace DW

    ''' <summary>Absence limits per module of the professional courses' subjects.</summary>
    Public Module LimitesFaltasModulos

        Private Function AtingidosModulos(alunos As IEnumerable(Of Student), limites As IEnumerable(Of LimitesFaltasDisciplinaModulo), tipos As AbsenceTypeEnum(), inicio As Date, fim As Date,
                                          idsRecuperadas As List(Of Integer), incluir As Func(Of Integer, Integer, LimiteFaltasTipo?)) As List(Of AtingiuLimitesFaltasAluno)
            Dim r As New List(Of AtingiuLimitesFaltasAluno)
            For Each a In alunos
                Dim item As New AtingiuLimitesFaltasAluno With {.Aluno = a}
                For Each l In limites.Where(Function(x) x.Max > 0)
                    Dim lim = l
                    Dim doAluno = a.Faltas.Where(Function(f) f.Disciplina = lim.Disciplina AndAlso (String.IsNullOrEmpty(lim.CodModulo) OrElse f.Modulo = lim.CodModulo) AndAlso
                                                     tipos.Contains(f.Tipo) AndAlso f.Data >= inicio AndAlso f.Data <= fim AndAlso
                                                     (idsRecuperadas Is Nothing OrElse Not idsRecuperadas.Contains(f.Id))).ToList()
                    Dim n = doAluno.Sum(Function(f) f.Tempos)
                    Dim tipo = incluir(n, lim.Max)
                    If tipo.HasValue Then
                        item.Faltas.Add(New AtingiuLimitesFaltas With {.Disciplina = lim.Disciplina, .Modulo = New Modulo With {.Codigo = lim.CodModulo},
                                        .DisciplinaSigla = If(doAluno.Select(Function(f) f.Sigla).FirstOrDefault(Function(s) Not String.IsNullOrEmpty(s)), lim.Disciplina), .Limite = lim.Max, .Faltas = n, .Tipo = tipo.Value})
                    End If
                Next
                If item.Faltas.Count > 0 Then r.Add(item)
            Next
            Return r
        End Function

        ''' <summary>The students who reached half of a module's (or subject's) limit but not the limit.</summary>
        <Extension>
        Public Function QueAtingiramMetadeLimiteDeFaltasModulos(alunos As IEnumerable(Of Student), limites As IEnumerable(Of LimitesFaltasDisciplinaModulo), tipos As AbsenceTypeEnum(), inicio As Date, fim As Date, Optional idsRecuperadas As List(Of Integer) = Nothing) As List(Of AtingiuLimitesFaltasAluno)
            Return AtingidosModulos(alunos, limites, tipos, inicio, fim, idsRecuperadas, Function(n, l) If(n * 2 >= l AndAlso n < l, LimiteFaltasTipo._Metade, CType(Nothing, LimiteFaltasTipo?)))
        End Function

        ''' <summary>The students who reached or passed a module's (or subject's) limit.</summary>
        <Extension>
        Public Function QueAtingiramLimiteDeFaltasModulos(alunos As IEnumerable(Of Student), limites As IEnumerable(Of LimitesFaltasDisciplinaModulo), tipos As AbsenceTypeEnum(), inicio As Date, fim As Date, Optional idsRecuperadas As List(Of Integer) = Nothing) As List(Of AtingiuLimitesFaltasAluno)
            Return AtingidosModulos(alunos, limites, tipos, inicio, fim, idsRecuperadas, Function(n, l) If(n >= l, If(n = l, LimiteFaltasTipo.Total, LimiteFaltasTipo.MaisDe), CType(Nothing, LimiteFaltasTipo?)))
        End Function

    End Module

End Namespace
