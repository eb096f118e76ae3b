Imports System.Runtime.CompilerServices
Imports DW.Entities
Imports InovarMais.Core.Shared

Namespace DW

    ''' <summary>The questions the reports ask of a group of students (one per enrolment).</summary>
    Public Module StudentExtensions

        ''' <summary>The students enrolled on that date.</summary>
        <Extension>
        Public Function InscritosAte(alunos As IEnumerable(Of Student), data As Date) As List(Of Student)
            Return alunos.Where(Function(x) x.InscritoEm(data)).ToList()
        End Function

        ''' <summary>The students enrolled at the end of the period (by the warehouse's dates of the three-period year).</summary>
        <Extension>
        Public Function InscritosAteFimPeriodo(alunos As IEnumerable(Of Student), p As PeriodsEnum, wh As WareHouse) As List(Of Student)
            Return alunos.InscritosAte(wh.DataPeriodoFim(p, TipoOrganizacao.Horario3PeriodosTradicionais))
        End Function

        ''' <summary>The students enrolled when the period began and still enrolled when it ended.</summary>
        <Extension>
        Public Function InscritosNoInicioPeriodo(alunos As IEnumerable(Of Student), inicio As Date, fim As Date) As List(Of Student)
            Return alunos.Where(Function(x) x.InscritoEm(inicio) AndAlso x.InscritoEm(fim)).ToList()
        End Function

        <Extension>
        Public Function ComNotas(alunos As IEnumerable(Of Student), p As PeriodsEnum, notas As String()) As List(Of Student)
            Return alunos.Where(Function(x) x.ContaNotas(p, notas) > 0).ToList()
        End Function

        <Extension>
        Public Function SemNotas(alunos As IEnumerable(Of Student), p As PeriodsEnum, notas As String()) As List(Of Student)
            Return alunos.Where(Function(x) x.ContaNotas(p, notas) = 0).ToList()
        End Function

        <Extension>
        Public Function ComNotasNumericas(alunos As IEnumerable(Of Student), p As PeriodsEnum) As List(Of Student)
            Return alunos.Where(Function(x) x.TenhoNotasQuantitativas(p)).ToList()
        End Function

        ''' <summary>The students with at least quantas grades among notas in the given subjects.</summary>
        <Extension>
        Public Function ComNotasSimultaneas(alunos As IEnumerable(Of Student), p As PeriodsEnum, disciplinas As String(), quantas As Integer, notas As String()) As List(Of Student)
            Return alunos.Where(Function(x) x.NotasDo(p).Count(Function(n) disciplinas.Contains(n.Disciplina) AndAlso notas.Contains(n.Valor)) >= quantas).ToList()
        End Function

        ''' <summary>The number of different students.</summary>
        <Extension>
        Public Function CountDistinct(alunos As IEnumerable(Of Student)) As Integer
            Return alunos.Select(Function(x) x.Id).Distinct().Count()
        End Function

        <Extension>
        Public Function DoGenero(alunos As IEnumerable(Of Student), genero As GenderEnum) As List(Of Student)
            Return alunos.Where(Function(x) genero = GenderEnum.Todos OrElse x.Sexo = genero).ToList()
        End Function

        <Extension>
        Public Function ComASE(alunos As IEnumerable(Of Student), escalao As String) As List(Of Student)
            Return alunos.Where(Function(x) x.Matricula IsNot Nothing AndAlso x.Matricula.EscalaoASE = escalao).ToList()
        End Function

        ''' <summary>The social-support levels the students have, in order.</summary>
        <Extension>
        Public Function GetEscaloesASE(alunos As IEnumerable(Of Student)) As IEnumerable(Of String)
            Return alunos.Where(Function(x) x.Matricula IsNot Nothing AndAlso Not String.IsNullOrEmpty(x.Matricula.EscalaoASE)).
                Select(Function(x) x.Matricula.EscalaoASE).Distinct().OrderBy(Function(x) x).ToList()
        End Function

        ''' <summary>How many grades of the subject in the period are within gama.</summary>
        <Extension>
        Public Function ContaTotalNotas(alunos As IEnumerable(Of Student), p As PeriodsEnum, disciplina As String, gama As String()) As Integer
            Return alunos.Sum(Function(x) x.NotasDo(p).Count(Function(n) n.Disciplina = disciplina AndAlso gama.Contains(n.Valor)))
        End Function

        ''' <summary>The grades within gama as a percentage of the grades within todas, over all subjects.</summary>
        <Extension>
        Public Function PercentagemNotas(alunos As IEnumerable(Of Student), p As PeriodsEnum, gama As String(), todas As String()) As Double
            Dim parte = alunos.Sum(Function(x) x.ContaNotas(p, gama))
            Dim total = alunos.Sum(Function(x) x.ContaNotas(p, todas))
            Return Utils.Percent(parte, total)
        End Function

        ''' <summary>In one subject, the grades within notas as a percentage of the grades within todas.</summary>
        <Extension>
        Public Function PercentagemComNotas(alunos As IEnumerable(Of Student), disciplina As String, p As PeriodsEnum, notas As String(), todas As String()) As Double
            Dim parte = alunos.Sum(Function(x) x.NotasDo(p).Count(Function(n) n.Disciplina = disciplina AndAlso notas.Contains(n.Valor)))
            Dim total = alunos.Sum(Function(x) x.NotasDo(p).Count(Function(n) n.Disciplina = disciplina AndAlso todas.Contains(n.Valor)))
            Return Utils.Percent(parte, total)
        End Function

        ''' <summary>The subjects whose grades within notas are more than limite percent of their grades within todas, with that percentage.</summary>
        <Extension>
        Public Function PercentagemComNotasDisciplinasSuperiorA(alunos As IEnumerable(Of Student), disciplinas As Disciplina(), p As PeriodsEnum, limite As Double, notas As String(), todas As String()) As Dictionary(Of Disciplina, Double)
            Dim r As New Dictionary(Of Disciplina, Double)
            For Each d In disciplinas
                Dim perc = alunos.PercentagemComNotas(d.Nome, p, notas, todas)
                If perc > limite Then r(d) = perc
            Next
            Return r
        End Function

        ''' <summary>The mean of the subject's numeric grades in the period, 0 when there is none.</summary>
        <Extension>
        Public Function MediaNotasNumericas(alunos As IEnumerable(Of Student), disciplina As String, p As PeriodsEnum) As Double
            Dim l = alunos.SelectMany(Function(x) x.NotasDo(p).Where(Function(n) n.Disciplina = disciplina)).
                Select(Function(n) n.Numerica()).Where(Function(v) v.HasValue).Select(Function(v) v.Value).ToList()
            Return If(l.Count = 0, 0, l.Average())
        End Function

        ''' <summary>The mean of all numeric grades in the period but those of the given subjects.</summary>
        <Extension>
        Public Function MediaNotasNumericasIgnoraDisciplinas(alunos As IEnumerable(Of Student), p As PeriodsEnum, ignorar As String()) As Double
            Dim l = alunos.SelectMany(Function(x) x.NumericasDo(p, ignorar)).ToList()
            Return If(l.Count = 0, 0, l.Average())
        End Function

        <Extension>
        Public Function GetNotasNumericasToArray(alunos As IEnumerable(Of Student), p As PeriodsEnum) As Double()
            Return alunos.SelectMany(Function(x) x.NumericasDo(p)).ToArray()
        End Function

        ''' <summary>The students with numeric grades and none negative.</summary>
        <Extension>
        Public Function TotalSemNegativas(alunos As IEnumerable(Of Student), p As PeriodsEnum) As Integer
            Return alunos.Where(Function(x) x.TenhoNotasQuantitativas(p) AndAlso x.ContaNegativasAlunoNumeric(p) = 0).CountDistinct()
        End Function

        ''' <summary>The students whose mean (leaving out the given subjects) reaches notaMerito, with no negative grade.</summary>
        <Extension>
        Public Function DoQuadroDeMerito(alunos As IEnumerable(Of Student), p As PeriodsEnum, notaMerito As Double, ignorar As String()) As IEnumerable(Of Student)
            Return alunos.Where(Function(x)
                                    Dim l = x.NumericasDo(p, ignorar).ToList()
                                    Return l.Count > 0 AndAlso l.Average() >= notaMerito AndAlso Not l.Any(Function(v) x.Negativa(v))
                                End Function).ToList()
        End Function

        ''' <summary>First cycle: the students whose every grade of the period (leaving out the given subjects) is "Muito Bom".</summary>
        <Extension>
        Public Function DoQuadroDeMerito1Ciclo(alunos As IEnumerable(Of Student), p As PeriodsEnum, ignorar As String()) As IEnumerable(Of Student)
            Return alunos.Where(Function(x)
                                    Dim l = x.NotasDo(p).Where(Function(n) Not ignorar.Contains(n.Disciplina)).ToList()
                                    Return l.Count > 0 AndAlso l.All(Function(n) String.Equals(If(n.Valor, "").Trim(), "Muito Bom", StringComparison.OrdinalIgnoreCase))
                                End Function).ToList()
        End Function

        ''' <summary>The grades within gama as a percentage of all the period's grades.</summary>
        <Extension>
        Public Function PercentagemNotas(alunos As IEnumerable(Of Student), p As PeriodsEnum, gama As String()) As Double
            Dim parte = alunos.Sum(Function(x) x.ContaNotas(p, gama))
            Dim total = alunos.Sum(Function(x) x.NotasDo(p).Count())
            Return Utils.Percent(parte, total)
        End Function

        ''' <summary>In one subject, the grades within gama as a percentage of all its grades in the period.</summary>
        <Extension>
        Public Function PercentagemNotas(alunos As IEnumerable(Of Student), disciplina As String, p As PeriodsEnum, gama As String()) As Double
            Dim parte = alunos.Sum(Function(x) x.NotasDo(p).Count(Function(n) n.Disciplina = disciplina AndAlso gama.Contains(n.Valor)))
            Dim total = alunos.Sum(Function(x) x.NotasDo(p).Count(Function(n) n.Disciplina = disciplina))
            Return Utils.Percent(parte, total)
        End Function

        ''' <summary>The mean of all the period's numeric grades, 0 when there is none.</summary>
        <Extension>
        Public Function MediaNotasNumericas(alunos As IEnumerable(Of Student), p As PeriodsEnum) As Double
            Dim l = alunos.SelectMany(Function(x) x.NumericasDo(p)).ToList()
            Return If(l.Count = 0, 0, l.Average())
        End Function

        ''' <summary>The mean of the period's numeric grades that are among notas.</summary>
        <Extension>
        Public Function MediaNotasNumericas(alunos As IEnumerable(Of Student), p As PeriodsEnum, notas As String()) As Double
            Dim l = alunos.SelectMany(Function(x) x.NotasDo(p).Where(Function(n) notas.Contains(n.Valor))).
                Select(Function(n) n.Numerica()).Where(Function(v) v.HasValue).Select(Function(v) v.Value).ToList()
            Return If(l.Count = 0, 0, l.Average())
        End Function

        ''' <summary>In one subject, the mean of the period's numeric grades that are among notas.</summary>
        <Extension>
        Public Function MediaNotasNumericas(alunos As IEnumerable(Of Student), disciplina As String, p As PeriodsEnum, notas As String()) As Double
            Dim l = alunos.SelectMany(Function(x) x.NotasDo(p).Where(Function(n) n.Disciplina = disciplina AndAlso notas.Contains(n.Valor))).
                Select(Function(n) n.Numerica()).Where(Function(v) v.HasValue).Select(Function(v) v.Value).ToList()
            Return If(l.Count = 0, 0, l.Average())
        End Function

        ''' <summary>In one subject, the grades within gama as a percentage of the grades within todas.</summary>
        <Extension>
        Public Function PercentagemNotas(alunos As IEnumerable(Of Student), disciplina As String, p As PeriodsEnum, gama As String(), todas As String()) As Double
            Return alunos.PercentagemComNotas(disciplina, p, gama, todas)
        End Function

        ''' <summary>The same over the students of one class.</summary>
        <Extension>
        Public Function PercentagemNotas(alunos As IEnumerable(Of Student), p As PeriodsEnum, gama As String(), todas As String(), idTurma As Object) As Double
            Return alunos.Where(Function(x) x.Matricula IsNot Nothing AndAlso x.Matricula.IDClasse = CStr(idTurma)).PercentagemNotas(p, gama, todas)
        End Function

        ''' <summary>In one module of a subject, the grades within gama as a percentage of the grades within todas.</summary>
        <Extension>
        Public Function PercentagemNotas(alunos As IEnumerable(Of Student), disciplina As String, codModulo As String, p As PeriodsEnum, gama As String(), todas As String()) As Double
            Dim doModulo = Function(n As Nota) n.Disciplina = disciplina AndAlso n.Modulo = codModulo
            Dim parte = alunos.Sum(Function(x) x.NotasDo(p).Count(Function(n) doModulo(n) AndAlso gama.Contains(n.Valor)))
            Dim total = alunos.Sum(Function(x) x.NotasDo(p).Count(Function(n) doModulo(n) AndAlso todas.Contains(n.Valor)))
            Return Utils.Percent(parte, total)
        End Function

        <Extension>
        Public Function GetNotasNumericasToArray(alunos As IEnumerable(Of Student), p As PeriodsEnum, disciplina As String) As Double()
            Return alunos.SelectMany(Function(x) x.NotasDo(p).Where(Function(n) n.Disciplina = disciplina)).
                Select(Function(n) n.Numerica()).Where(Function(v) v.HasValue).Select(Function(v) v.Value).ToArray()
        End Function

        ''' <summary>The mean of the numeric grades of a module of a subject, 0 when there is none.</summary>
        <Extension>
        Public Function MediaNotasNumericas(alunos As IEnumerable(Of Student), disciplina As String, p As PeriodsEnum, codModulo As String) As Double
            Dim l = alunos.SelectMany(Function(x) x.NotasDo(p).Where(Function(n) n.Disciplina = disciplina AndAlso n.Modulo = codModulo)).
                Select(Function(n) n.Numerica()).Where(Function(v) v.HasValue).Select(Function(v) v.Value).ToList()
            Return If(l.Count = 0, 0, l.Average())
        End Function

        <Extension>
        Public Function ContaTotalNotas(alunos As IEnumerable(Of Student), p As PeriodsEnum, disciplina As String, codModulo As String, gama As String()) As Integer
            Return alunos.Sum(Function(x) x.NotasDo(p).Count(Function(n) n.Disciplina = disciplina AndAlso n.Modulo = codModulo AndAlso gama.Contains(n.Valor)))
        End Function

        ''' <summary>The students with a grade within notas in a module of a subject.</summary>
        <Extension>
        Public Function ComNotas(alunos As IEnumerable(Of Student), p As PeriodsEnum, disciplina As String, codModulo As String, notas As String()) As List(Of Student)
            Return alunos.Where(Function(x) x.NotasDo(p).Any(Function(n) n.Disciplina = disciplina AndAlso n.Modulo = codModulo AndAlso notas.Contains(n.Valor))).ToList()
        End Function

        ''' <summary>The absences of the kinds between the dates, in one subject or (Nothing) in all.</summary>
        <Extension>
        Public Function ContaFaltas(alunos As IEnumerable(Of Student), tipos As AbsenceTypeEnum(), inicio As Date, fim As Date, Optional disciplina As String = Nothing) As Integer
            Return alunos.Sum(Function(x) x.ContaFaltas(tipos, inicio, fim, disciplina))
        End Function

        ''' <summary>The subjects with a grade within notas in the period, one per subject.</summary>
        <Extension>
        Public Function GetDisciplinasComNotas(alunos As IEnumerable(Of Student), p As PeriodsEnum, notas As String()) As List(Of MatriculaDisciplina)
            Dim r As New List(Of MatriculaDisciplina)
            For Each n In alunos.SelectMany(Function(x) x.NotasDo(p)).Where(Function(x) notas.Contains(x.Valor))
                If Not r.Any(Function(d) d.Nome = n.Disciplina) Then r.Add(New MatriculaDisciplina With {.Nome = n.Disciplina, .Sigla = n.Sigla, .Situation = RegistrationSituationEnum.Normal})
            Next
            Return r.OrderBy(Function(x) x.Nome).ToList()
        End Function

        <Extension>
        Public Function GetDisciplinasComNotasDistintas(alunos As IEnumerable(Of Student), p As PeriodsEnum, notas As String()) As List(Of Disciplina)
            Return alunos.GetDisciplinasComNotas(p, notas).Select(Function(x) New Disciplina With {.Nome = x.Nome, .Sigla = x.Sigla}).Distinct().ToList()
        End Function

        <Extension>
        Public Function GetNomesDisciplinasComNotas(alunos As IEnumerable(Of Student), p As PeriodsEnum, notas As String()) As List(Of String)
            Return alunos.GetDisciplinasComNotas(p, notas).Select(Function(x) x.Nome).ToList()
        End Function

        <Extension>
        Public Function GetSiglasDisciplinasComNotas(alunos As IEnumerable(Of Student), p As PeriodsEnum, notas As String()) As List(Of String)
            Return alunos.GetDisciplinasComNotas(p, notas).Select(Function(x) x.Sigla).Distinct().ToList()
        End Function

        ''' <summary>Each subject with a grade within notas in the period, with the modules that have such grades.</summary>
        <Extension>
        Public Function GetDisciplinasEModulosComNotas(alunos As IEnumerable(Of Student), p As PeriodsEnum, notas As String()) As List(Of DisciplinaModulos)
            Dim r As New List(Of DisciplinaModulos)
            For Each n In alunos.SelectMany(Function(x) x.NotasDo(p)).Where(Function(x) notas.Contains(x.Valor) AndAlso Not String.IsNullOrEmpty(x.Modulo))
                Dim d = r.FirstOrDefault(Function(x) x.Disciplina.Nome = n.Disciplina)
                If d Is Nothing Then
                    d = New DisciplinaModulos With {.Disciplina = New Disciplina With {.Nome = n.Disciplina, .Sigla = n.Sigla}}
                    r.Add(d)
                End If
                If Not d.Modulos.Any(Function(m) m.Codigo = n.Modulo) Then d.Modulos.Add(New Modulo With {.Codigo = n.Modulo, .Nome = n.ModuloNome})
            Next
            Return r.OrderBy(Function(x) x.Disciplina.Nome).ToList()
        End Function

        ''' <summary>The students of the class whose enrolment in the subject was not cancelled by the date.</summary>
        <Extension>
        Public Function ComSituacaoDisciplinaValida(alunos As IEnumerable(Of Student), idTurma As String, disciplina As String, ate As Date) As List(Of Student)
            Return alunos.Where(Function(x) x.Matricula IsNot Nothing AndAlso x.Matricula.IDClasse = idTurma AndAlso
                                    x.Disciplinas.Any(Function(d) d.Nome = disciplina AndAlso Not (d.Situation = RegistrationSituationEnum.Anulada AndAlso d.DataSituacao <= ate))).ToList()
        End Function

        ''' <summary>Sorts the students in place: modo 1 by their number in the class, 2 by name, 3 by process number; ties by name.</summary>
        <Extension>
        Public Sub SetStudentsSorted(alunos As List(Of Student), app As AppItem, modo As Integer)
            Dim ordenados As List(Of Student)
            Select Case modo
                Case 1
                    ordenados = alunos.OrderBy(Function(x) If(x.Matricula Is Nothing, Integer.MaxValue, x.Matricula.Ordem)).ThenBy(Function(x) x.Nome).ToList()
                Case 3
                    ordenados = alunos.OrderBy(Function(x) Val(x.Number)).ThenBy(Function(x) x.Nome).ToList()
                Case Else
                    ordenados = alunos.OrderBy(Function(x) x.Nome).ToList()
            End Select
            alunos.Clear()
            alunos.AddRange(ordenados)
        End Sub

#Region "Absence limits"

        Private Function Atingidos(alunos As IEnumerable(Of Student), limites As Dictionary(Of String, Integer), tipos As AbsenceTypeEnum(), disciplinas As String(), inicio As Date, fim As Date, idsRecuperadas As List(Of Integer), incluir As Func(Of Integer, Integer, LimiteFaltasTipo?)) As List(Of AtingiuLimitesFaltasAluno)
            Dim r As New List(Of AtingiuLimitesFaltasAluno)
            For Each a In alunos
                Dim item As New AtingiuLimitesFaltasAluno With {.Aluno = a}
                For Each disc In disciplinas
                    Dim limite As Integer
                    If limites Is Nothing OrElse Not limites.TryGetValue(disc, limite) OrElse limite <= 0 Then Continue For
                    Dim doAluno = a.Faltas.Where(Function(f) f.Disciplina = disc AndAlso tipos.Contains(f.Tipo) AndAlso f.Data >= inicio AndAlso f.Data <= fim AndAlso
                                                     (idsRecuperadas Is Nothing OrElse Not idsRecuperadas.Contains(f.Id))).ToList()
                    Dim n = doAluno.Sum(Function(f) f.Tempos)
                    Dim tipo = incluir(n, limite)
                    If tipo.HasValue Then
                        Dim codModulo = doAluno.Select(Function(f) f.Modulo).Distinct().ToList()
                        item.Faltas.Add(New AtingiuLimitesFaltas With {.Disciplina = disc, .Modulo = New Modulo With {.Codigo = If(codModulo.Count = 1, codModulo(0), "")}, .DisciplinaSigla = If(doAluno.Select(Function(f) f.Sigla).FirstOrDefault(Function(s) Not String.IsNullOrEmpty(s)), disc), .Limite = limite, .Faltas = n, .Tipo = tipo.Value})
                    End If
                Next
                If item.Faltas.Count > 0 Then r.Add(item)
            Next
            Return r
        End Function

        ''' <summary>The students who reached half of a subject's limit but not the limit.</summary>
        <Extension>
        Public Function QueAtingiramMetadeLimiteDeFaltas(alunos As IEnumerable(Of Student), limites As Dictionary(Of String, Integer), tipos As AbsenceTypeEnum(), disciplinas As String(), inicio As Date, fim As Date, Optional idsRecuperadas As List(Of Integer) = Nothing) As List(Of AtingiuLimitesFaltasAluno)
            Return Atingidos(alunos, limites, tipos, disciplinas, inicio, fim, idsRecuperadas, Function(n, l) If(n * 2 >= l AndAlso n < l, LimiteFaltasTipo._Metade, CType(Nothing, LimiteFaltasTipo?)))
        End Function

        ''' <summary>The students who reached or passed a subject's limit.</summary>
        <Extension>
        Public Function QueAtingiramLimiteDeFaltas(alunos As IEnumerable(Of Student), limites As Dictionary(Of String, Integer), tipos As AbsenceTypeEnum(), disciplinas As String(), inicio As Date, fim As Date, Optional idsRecuperadas As List(Of Integer) = Nothing) As List(Of AtingiuLimitesFaltasAluno)
            Return Atingidos(alunos, limites, tipos, disciplinas, inicio, fim, idsRecuperadas, Function(n, l) If(n >= l, If(n = l, LimiteFaltasTipo.Total, LimiteFaltasTipo.MaisDe), CType(Nothing, LimiteFaltasTipo?)))
        End Function

        ''' <summary>
        ''' Every subject where the student reached half the limit (_Metade), the limit (Total), went
        ''' past it (MaisDe), or, past it by exactly one lesson, ExcedeuUm.
        ''' </summary>
        <Extension>
        Public Function QueAtingiramUltrapassaramLimitesDeFaltas(alunos As IEnumerable(Of Student), limites As Dictionary(Of String, Integer), tipos As AbsenceTypeEnum(), disciplinas As String(), inicio As Date, fim As Date, Optional idsRecuperadas As List(Of Integer) = Nothing) As List(Of AtingiuLimitesFaltasAluno)
            Return Atingidos(alunos, limites, tipos, disciplinas, inicio, fim, idsRecuperadas,
                             Function(n, l)
                                 If n = l + 1 Then Return LimiteFaltasTipo.ExcedeuUm
                                 If n > l Then Return LimiteFaltasTipo.MaisDe
                                 If n = l Then Return LimiteFaltasTipo.Total
                                 If n * 2 >= l Then Return LimiteFaltasTipo._Metade
                                 Return Nothing
                             End Function)
        End Function

#End Region

#Region "Behaviour"

        Private Function Registos(a As Student, inicio As Date, fim As Date, positivo As Boolean?) As List(Of Comportamento)
            Return a.Comportamentos.Where(Function(c) c.Data >= inicio AndAlso c.Data <= fim AndAlso (Not positivo.HasValue OrElse c.Positivo = positivo.Value)).ToList()
        End Function

        <Extension>
        Public Function ComComportamentos(alunos As IEnumerable(Of Student), inicio As Date, fim As Date) As List(Of Student)
            Return alunos.Where(Function(a) Registos(a, inicio, fim, Nothing).Count > 0).ToList()
        End Function

        <Extension>
        Public Function ComComportamentosNegativos(alunos As IEnumerable(Of Student), inicio As Date, fim As Date) As List(Of Student)
            Return alunos.Where(Function(a) Registos(a, inicio, fim, False).Count > 0).ToList()
        End Function

        Private Function AsTuple(alunos As IEnumerable(Of Student), inicio As Date, fim As Date, positivo As Boolean?) As List(Of Tuple(Of String, String, List(Of String)))
            Return alunos.Select(Function(a) Tuple.Create(a.Number, a.Nome, Registos(a, inicio, fim, positivo).OrderBy(Function(c) c.Data).Select(Function(c) c.Descricao).ToList())).
                Where(Function(t) t.Item3.Count > 0).ToList()
        End Function

        ''' <summary>Each student with behaviour records between the dates: number, name and the records' descriptions.</summary>
        <Extension>
        Public Function ComComportamentosAsTuple(alunos As IEnumerable(Of Student), inicio As Date, fim As Date) As List(Of Tuple(Of String, String, List(Of String)))
            Return AsTuple(alunos, inicio, fim, Nothing)
        End Function

        <Extension>
        Public Function ComComportamentosPositivosAsTuple(alunos As IEnumerable(Of Student), inicio As Date, fim As Date) As List(Of Tuple(Of String, String, List(Of String)))
            Return AsTuple(alunos, inicio, fim, True)
        End Function

        <Extension>
        Public Function ComComportamentosNegativosAsTuple(alunos As IEnumerable(Of Student), inicio As Date, fim As Date) As List(Of Tuple(Of String, String, List(Of String)))
            Return AsTuple(alunos, inicio, fim, False)
        End Function

#End Region

    End Module

End Namespace
