Namespace DW.Entities

    ''' <summary>A person of the warehouse: the key, process number, name and sex.</summary>
    Public Class Person
        Public Property Id As Integer
        Public Property Number As String
        Public Property Nome As String
        Public Property Sexo As GenderEnum
    End Class

    ''' <summary>A subject: its name and short name.</summary>
    Public Class Disciplina
        Public Property Nome As String
        Public Property Sigla As String

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o = TryCast(obj, Disciplina)
            Return o IsNot Nothing AndAlso String.Equals(o.Nome, Nome) AndAlso String.Equals(o.Sigla, Sigla)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return If(Nome, "").GetHashCode() Xor If(Sigla, "").GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Return Nome
        End Function
    End Class

    ''' <summary>A subject of a class, with its place in the class's list.</summary>
    Public Class DisciplinaTurma
        Inherits Disciplina
        Public Property Ordem As Integer
    End Class

    ''' <summary>A subject of an enrolment, with the subject's own situation and its date.</summary>
    Public Class MatriculaDisciplina
        Inherits Disciplina
        Public Property Situation As RegistrationSituationEnum
        Public Property DataSituacao As Date
    End Class

    ''' <summary>A module of a professional course's subject.</summary>
    Public Class Modulo
        Public Property Codigo As String
        Public Property Nome As String

        ''' <summary>The code, and with comNome the name after it ("3 - Name").</summary>
        Public Function CodigoNome(comNome As Boolean) As String
            If Not comNome OrElse String.IsNullOrEmpty(Nome) Then Return Codigo
            Return Codigo & " - " & Nome
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o = TryCast(obj, Modulo)
            Return o IsNot Nothing AndAlso String.Equals(o.Codigo, Codigo)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return If(Codigo, "").GetHashCode()
        End Function
    End Class

    ''' <summary>A subject and the modules of it that have grades.</summary>
    Public Class DisciplinaModulos
        Public Property Disciplina As Disciplina
        Public Property Modulos As New List(Of Modulo)
    End Class

    ''' <summary>The absence limit of a module of a subject.</summary>
    Public Class LimitesFaltasDisciplinaModulo
        Public Property Disciplina As String
        Public Property CodModulo As String
        Public Property Max As Integer
    End Class

    ''' <summary>A class of the warehouse: key, name, school year, kind of teaching and subjects.</summary>
    Public Class Classe
        Public Property ID As String
        Public Property Nome As String
        Public Property Level As LevelEnum
        Public Property TipoEnsino As TipoEnsino
        Public Property Disciplinas As New List(Of DisciplinaTurma)

        ''' <summary>The key of the class's school year.</summary>
        Public ReadOnly Property AnoID As Integer
            Get
                Return If(Level Is Nothing, 0, Level.ID)
            End Get
        End Property
    End Class

    ''' <summary>An enrolment: the class, year, kind of teaching, situation (and since when), start, order in the class, CEI and social-support level.</summary>
    Public Class Registration
        Public Property Id As Integer
        Public Property IDClasse As String
        Public Property LevelID As Integer
        Public Property Tipo As TipoEnsino
        Public Property Situation As RegistrationSituationEnum
        Public Property SituationDate As Date
        Public Property DataInicio As Date
        Public Property Ordem As Integer
        Public Property CEI As Boolean
        Public Property EscalaoASE As String
    End Class

    ''' <summary>A grade of a subject (and module) in a period; Alinea marks a descriptive record, not a grade.</summary>
    Public Class Nota
        Public Property Disciplina As String
        Public Property Sigla As String
        Public Property Modulo As String
        Public Property ModuloNome As String
        Public Property Periodo As PeriodsEnum
        Public Property Valor As String
        Public Property Alinea As Boolean

        ''' <summary>The grade as a number, or Nothing when it is not a number.</summary>
        Public Function Numerica() As Double?
            Dim d As Double
            If Not Alinea AndAlso Double.TryParse(If(Valor, "").Trim().Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
            Return Nothing
        End Function
    End Class

    ''' <summary>An absence: its key, subject (and module), date, period, kind and number of lessons.</summary>
    Public Class Falta
        Public Property Id As Integer
        Public Property Disciplina As String
        Public Property Sigla As String
        Public Property Modulo As String
        Public Property Data As Date
        Public Property Periodo As PeriodsEnum
        Public Property AnoLetivo As Integer
        Public Property Tipo As AbsenceTypeEnum
        Public Property Tempos As Integer = 1
    End Class

    ''' <summary>A behaviour record: date, positive or negative, and its description.</summary>
    Public Class Comportamento
        Public Property Data As Date
        Public Property Positivo As Boolean
        Public Property Descricao As String
    End Class

    ''' <summary>A student with one enrolment, its subjects, grades, absences and behaviour records.</summary>
    Public Class Student
        Inherits Person

        Public Property Matricula As Registration
        Public Property Disciplinas As New List(Of MatriculaDisciplina)
        Public Property Notas As New List(Of Nota)
        Public Property Faltas As New List(Of Falta)
        Public Property Comportamentos As New List(Of Comportamento)

        ''' <summary>The school year of the enrolment.</summary>
        Public ReadOnly Property Level As LevelEnum
            Get
                Return If(Matricula Is Nothing, Nothing, LevelEnum.GetLevelByID(Matricula.LevelID))
            End Get
        End Property

        ''' <summary>True when the year grades from 0 to 20 (secondary), so a grade under 10 is negative; else under 3.</summary>
        Public Function Escala20() As Boolean
            Dim l = Level
            Return l IsNot Nothing AndAlso l.NivelDeEnsino = NivelDeEnsino.Secundario
        End Function

        Public Function Negativa(valor As Double) As Boolean
            Return valor < If(Escala20(), 9.5, 2.5)
        End Function

        Friend Function NotasDo(p As PeriodsEnum) As IEnumerable(Of Nota)
            Return Notas.Where(Function(n) n.Periodo = p AndAlso Not n.Alinea)
        End Function

        Friend Function NumericasDo(p As PeriodsEnum, Optional ignorar As IEnumerable(Of String) = Nothing) As IEnumerable(Of Double)
            Return NotasDo(p).Where(Function(n) ignorar Is Nothing OrElse Not ignorar.Contains(n.Disciplina)).
                Select(Function(n) n.Numerica()).Where(Function(v) v.HasValue).Select(Function(v) v.Value)
        End Function

        ''' <summary>The numeric grade of the subject in the period, 0 when there is none.</summary>
        Public Function GetNotaDisciplina(disciplina As String, p As PeriodsEnum) As Double
            Dim v = NotasDo(p).Where(Function(n) n.Disciplina = disciplina).Select(Function(n) n.Numerica()).FirstOrDefault(Function(x) x.HasValue)
            Return If(v, 0)
        End Function

        Public Function GetNotaDisciplinaModulo(disciplina As String, codModulo As String, p As PeriodsEnum) As Double
            Dim v = NotasDo(p).Where(Function(n) n.Disciplina = disciplina AndAlso n.Modulo = codModulo).Select(Function(n) n.Numerica()).FirstOrDefault(Function(x) x.HasValue)
            Return If(v, 0)
        End Function

        Public Function TenhoNotas(p As PeriodsEnum) As Boolean
            Return NotasDo(p).Any()
        End Function

        ''' <summary>True when the student has a grade among notas in the period.</summary>
        Public Function TenhoNotas(p As PeriodsEnum, notas As String()) As Boolean
            Return ContaNotas(p, notas) > 0
        End Function

        ''' <summary>The grade of the subject in the period as written, when it is among notas; else "".</summary>
        Public Function GetNotaDisciplina(disciplina As String, p As PeriodsEnum, notas As String()) As String
            Dim n = NotasDo(p).FirstOrDefault(Function(x) x.Disciplina = disciplina AndAlso notas.Contains(x.Valor))
            Return If(n Is Nothing, "", n.Valor)
        End Function

        Public Function TenhoNotasQuantitativas(p As PeriodsEnum) As Boolean
            Return NumericasDo(p).Any()
        End Function

        Public Function TenhoAlineas(p As PeriodsEnum) As Boolean
            Return Notas.Any(Function(n) n.Periodo = p AndAlso n.Alinea)
        End Function

        ''' <summary>How many of the period's grades are among notas.</summary>
        Public Function ContaNotas(p As PeriodsEnum, notas As String()) As Integer
            Return NotasDo(p).Count(Function(n) notas.Contains(n.Valor))
        End Function

        Public Function CountRatesAluno(p As PeriodsEnum, notas As String()) As Integer
            Return ContaNotas(p, notas)
        End Function

        Public Function ContaNegativasAlunoNumeric(p As PeriodsEnum) As Integer
            Return NumericasDo(p).Count(Function(v) Negativa(v))
        End Function

        Public Function ContaNegativasAluno(p As PeriodsEnum) As Integer
            Return ContaNegativasAlunoNumeric(p)
        End Function

        ''' <summary>The mean of the period's numeric grades, 0 when there is none.</summary>
        Public Function MediaAluno(p As PeriodsEnum) As Double
            Dim l = NumericasDo(p).ToList()
            Return If(l.Count = 0, 0, l.Average())
        End Function

        ''' <summary>The mean of the period's numeric grades but those of the given subjects, 0 when there is none.</summary>
        Public Function MediaAluno(p As PeriodsEnum, ignorar As String()) As Double
            Dim l = NumericasDo(p, ignorar).ToList()
            Return If(l.Count = 0, 0, l.Average())
        End Function

        ''' <summary>The share (0 to 100) of the period's numeric grades that are not negative.</summary>
        Public Function PercentagemSucessoAluno(p As PeriodsEnum) As Double
            Dim l = NumericasDo(p).ToList()
            If l.Count = 0 Then Return 0
            Return 100.0 * l.Where(Function(v) Not Negativa(v)).Count() / l.Count
        End Function

        ''' <summary>The period's numeric grades, except those of the given subjects; arredondar rounds each to a whole number.</summary>
        Public Function RatesToDoubleArray(p As PeriodsEnum, arredondar As Boolean, ignorar As String()) As Double()
            Return NumericasDo(p, ignorar).Select(Function(v) If(arredondar, Math.Round(v, MidpointRounding.AwayFromZero), v)).ToArray()
        End Function

        ''' <summary>The period's grades as written, except those of the given subjects.</summary>
        Public Function RatesToStringArray(p As PeriodsEnum, ignorar As String()) As String()
            Return NotasDo(p).Where(Function(n) Not ignorar.Contains(n.Disciplina)).Select(Function(n) n.Valor).ToArray()
        End Function

        ''' <summary>The subjects with a grade among notas in the period.</summary>
        Public Function DaDisciplinasComNotasPeriodo(p As PeriodsEnum, notas As String()) As IEnumerable(Of Disciplina)
            Return NotasDo(p).Where(Function(n) notas.Contains(n.Valor)).
                Select(Function(n) New Disciplina With {.Nome = n.Disciplina, .Sigla = n.Sigla}).Distinct()
        End Function

        ''' <summary>Absences of the kinds in the given subjects, in the period of that school year.</summary>
        Public Function ContaFaltasDisciplinas(p As PeriodsEnum, tipos As AbsenceTypeEnum(), disciplinas As String(), anoLetivo As Integer) As Integer
            Return Faltas.Where(Function(f) f.Periodo = p AndAlso (f.AnoLetivo = 0 OrElse f.AnoLetivo = anoLetivo) AndAlso tipos.Contains(f.Tipo) AndAlso disciplinas.Contains(f.Disciplina)).Sum(Function(f) f.Tempos)
        End Function

        Public Function ContaFaltas(tipos As AbsenceTypeEnum(), inicio As Date, fim As Date, Optional disciplina As String = Nothing) As Integer
            Return Faltas.Where(Function(f) f.Data >= inicio AndAlso f.Data <= fim AndAlso tipos.Contains(f.Tipo) AndAlso (disciplina Is Nothing OrElse f.Disciplina = disciplina)).Sum(Function(f) f.Tempos)
        End Function

        ''' <summary>
        ''' The period's absences of the kinds: with porDisciplina only those of the given subjects
        ''' (of that school year), else all of them.
        ''' </summary>
        Public Function ContaFaltas(p As PeriodsEnum, tipos As AbsenceTypeEnum(), disciplinas As String(), anoLetivo As Integer, porDisciplina As Boolean) As Integer
            If porDisciplina Then Return ContaFaltasDisciplinas(p, tipos, disciplinas, anoLetivo)
            Return Faltas.Where(Function(f) f.Periodo = p AndAlso (f.AnoLetivo = 0 OrElse f.AnoLetivo = anoLetivo) AndAlso tipos.Contains(f.Tipo)).Sum(Function(f) f.Tempos)
        End Function

        ''' <summary>True when, by the date, the enrolment is in one of the situations.</summary>
        Public Function TemSituacaoMatricula(situacoes As RegistrationSituationEnum(), ate As Date) As Boolean
            Return Matricula IsNot Nothing AndAlso situacoes.Contains(Matricula.Situation) AndAlso Matricula.SituationDate <= ate
        End Function

        ''' <summary>True while the enrolment, on that date, has begun and is not ended (cancelled, transferred, dropped out).</summary>
        Public Function InscritoEm(data As Date) As Boolean
            If Matricula Is Nothing OrElse Matricula.DataInicio > data Then Return False
            Dim terminadas = {RegistrationSituationEnum.Transferido, RegistrationSituationEnum.Desistencia, RegistrationSituationEnum.ErroUtilizador, RegistrationSituationEnum.RegistoAnulado}
            Return Not (terminadas.Contains(Matricula.Situation) AndAlso Matricula.SituationDate <= data)
        End Function

    End Class

End Namespace
