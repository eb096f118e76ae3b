Imports DW.Entities

Namespace DW

    ''' <summary>Lessons planned and given.</summary>
    Public Class AulasPrevistasDadas
        Public Property Previstas As Integer
        Public Property Dadas As Integer
    End Class

    ''' <summary>The start and end of one period of the year under one organisation of the year.</summary>
    Public Class PeriodoDatas
        Public Property TipoOrganizacao As TipoOrganizacao
        Public Property Periodo As PeriodsEnum
        Public Property Inicio As Date
        Public Property Fim As Date
    End Class

    ''' <summary>Lessons of a class's subject (and module) in a period.</summary>
    Public Class AulasTurma
        Public Property IDClasse As String
        Public Property Disciplina As String
        Public Property Modulo As String
        Public Property Periodo As PeriodsEnum
        Public Property Previstas As Integer
        Public Property Dadas As Integer
    End Class

    ''' <summary>The absence limit of a class's subject in a period.</summary>
    Public Class LimiteFaltas
        Public Property IDClasse As String
        Public Property Disciplina As String
        Public Property Periodo As PeriodsEnum
        Public Property Maximo As Integer
    End Class

    ''' <summary>
    ''' One school year of one school, as DataWareHouseLoader read it: the classes, the students
    ''' (one per enrolment) with their grades and absences, the period dates, the lessons and the
    ''' absence limits.
    ''' </summary>
    Public Class WareHouse

        Public Property Year As Integer
        Public Property Acores As Boolean
        Public Property Nif As String
        Public Property Students As New List(Of Student)
        Public Property Turmas As New List(Of Classe)
        Public Property Periodos As New List(Of PeriodoDatas)
        Public Property Aulas As New List(Of AulasTurma)
        Public Property LimitesFaltas As New List(Of LimiteFaltas)

        Private Function Datas(p As PeriodsEnum, tipo As TipoOrganizacao) As PeriodoDatas
            Dim d = Periodos.FirstOrDefault(Function(x) x.Periodo = p AndAlso x.TipoOrganizacao = tipo)
            If d Is Nothing Then d = Periodos.FirstOrDefault(Function(x) x.Periodo = p)
            If d Is Nothing Then Throw New InvalidOperationException("The school year " & Year & " has no dates for period " & CInt(p) & ".")
            Return d
        End Function

        ''' <summary>The first day of the year's first period.</summary>
        Public Function DataInicio1Periodo() As Date
            If Periodos.Count = 0 Then Throw New InvalidOperationException("The school year " & Year & " has no period dates.")
            Return Periodos.Min(Function(x) x.Inicio)
        End Function

        Public Function DataPeriodoInicio(p As PeriodsEnum, tipo As TipoOrganizacao) As Date
            Return Datas(p, tipo).Inicio
        End Function

        Public Function DataPeriodoFim(p As PeriodsEnum, tipo As TipoOrganizacao) As Date
            Return Datas(p, tipo).Fim
        End Function

        ''' <summary>The day before the next period starts; for the year's last period, its own end.</summary>
        Public Function DataPeriodoInicioProximoFimAnoLetivo(p As PeriodsEnum, tipo As TipoOrganizacao) As Date
            Dim atual = Datas(p, tipo)
            Dim seguinte = Periodos.Where(Function(x) x.TipoOrganizacao = atual.TipoOrganizacao AndAlso x.Inicio > atual.Fim).OrderBy(Function(x) x.Inicio).FirstOrDefault()
            Return If(seguinte Is Nothing, atual.Fim, seguinte.Inicio.AddDays(-1))
        End Function

        ''' <summary>The school years that have classes.</summary>
        Public Function GetLevels() As List(Of LevelEnum)
            Return Turmas.Where(Function(x) x.Level IsNot Nothing).Select(Function(x) x.Level).Distinct().ToList()
        End Function

        ''' <summary>The students of the year's enrolments, optionally only those enrolled on that date.</summary>
        Public Function GetAlunosDoAno(level As LevelEnum, Optional ate As Date? = Nothing) As List(Of Student)
            Return Students.Where(Function(x) x.Matricula IsNot Nothing AndAlso x.Matricula.LevelID = level.ID AndAlso (Not ate.HasValue OrElse x.InscritoEm(ate.Value))).ToList()
        End Function

        Public Function GetAlunosDaTurma(turma As Classe) As List(Of Student)
            Return Students.Where(Function(x) x.Matricula IsNot Nothing AndAlso x.Matricula.IDClasse = turma.ID).ToList()
        End Function

        Public Function GetClasses(level As LevelEnum) As IEnumerable(Of Classe)
            Return Turmas.Where(Function(x) x.Level Is level)
        End Function

        ''' <summary>The classes of any of the school years.</summary>
        Public Function GetClasses(levels As LevelEnum()) As IEnumerable(Of Classe)
            Return Turmas.Where(Function(x) levels.Contains(x.Level))
        End Function

        Public Function GetClasse(idTurma As String) As Classe
            Return Turmas.FirstOrDefault(Function(x) x.ID = idTurma)
        End Function

        Public Function GetNomeTurma(idTurma As String, tipo As TipoEnsino) As String
            Dim c = Turmas.FirstOrDefault(Function(x) x.ID = CStr(idTurma) AndAlso x.TipoEnsino = tipo)
            Return If(c Is Nothing, "", c.Nome)
        End Function

        ''' <summary>The class's name after the short name of its school year.</summary>
        Public Function GetNomeTurmaComAno(idTurma As String, tipo As TipoEnsino) As String
            Dim c = Turmas.FirstOrDefault(Function(x) x.ID = CStr(idTurma) AndAlso x.TipoEnsino = tipo)
            If c Is Nothing Then Return ""
            Return If(c.Level Is Nothing, c.Nome, c.Level.NomeReduzido & " " & c.Nome)
        End Function

        ''' <summary>The subjects of the year's classes, one per name, in their order.</summary>
        Public Function GetDisciplinesAno(level As LevelEnum) As List(Of DisciplinaTurma)
            Return GetClasses(level).SelectMany(Function(x) x.Disciplinas).GroupBy(Function(x) x.Nome).
                Select(Function(g) g.First()).OrderBy(Function(x) x.Ordem).ThenBy(Function(x) x.Nome).ToList()
        End Function

        Public Function GetDisciplinesAnoString(level As LevelEnum) As List(Of String)
            Return GetDisciplinesAno(level).Select(Function(x) x.Nome).ToList()
        End Function

        ''' <summary>The names of the class's subjects, in their order.</summary>
        Public Function GetDisciplines(idTurma As String, tipo As TipoEnsino) As List(Of String)
            Dim c = Turmas.FirstOrDefault(Function(x) x.ID = CStr(idTurma) AndAlso x.TipoEnsino = tipo)
            If c Is Nothing Then Return New List(Of String)
            Return c.Disciplinas.OrderBy(Function(x) x.Ordem).Select(Function(x) x.Nome).Distinct().ToList()
        End Function

        ''' <summary>The lessons planned and given to the classes in a subject, over the periods.</summary>
        Public Function GetAulasDadasByTurmas(idsTurmas As IEnumerable(Of String), disciplina As String, periodos As PeriodsEnum()) As AulasPrevistasDadas
            Dim l = Aulas.Where(Function(x) idsTurmas.Contains(x.IDClasse) AndAlso x.Disciplina = disciplina AndAlso periodos.Contains(x.Periodo)).ToList()
            Return New AulasPrevistasDadas With {.Previstas = l.Sum(Function(x) x.Previstas), .Dadas = l.Sum(Function(x) x.Dadas)}
        End Function

        ''' <summary>The lessons planned and given to the classes in a module of a subject, over the year.</summary>
        Public Function GetAulasDadasByTurmas(idsTurmas As IEnumerable(Of String), disciplina As String, tipo As TipoEnsino, codModulo As String) As AulasPrevistasDadas
            Dim ids = Turmas.Where(Function(x) x.TipoEnsino = tipo AndAlso idsTurmas.Contains(x.ID)).Select(Function(x) x.ID).ToList()
            Dim l = Aulas.Where(Function(x) ids.Contains(x.IDClasse) AndAlso x.Disciplina = disciplina AndAlso x.Modulo = codModulo).ToList()
            Return New AulasPrevistasDadas With {.Previstas = l.Sum(Function(x) x.Previstas), .Dadas = l.Sum(Function(x) x.Dadas)}
        End Function

        ''' <summary>The absence limit of each of the class's subjects in the period.</summary>
        Public Function GetLimitesFaltasPorDisciplina(idTurma As String, p As PeriodsEnum, tipo As TipoEnsino) As Dictionary(Of String, Integer)
            Dim ids = Turmas.Where(Function(x) x.ID = CStr(idTurma) AndAlso x.TipoEnsino = tipo).Select(Function(x) x.ID).ToList()
            Dim r As New Dictionary(Of String, Integer)
            For Each l In LimitesFaltas.Where(Function(x) ids.Contains(x.IDClasse) AndAlso x.Periodo = p)
                r(l.Disciplina) = l.Maximo
            Next
            Return r
        End Function

    End Class

    ''' <summary>A school year's key and name.</summary>
    Public Class Ano
        Public Property ID As Integer
        Public Property Nome As String
    End Class

    ''' <summary>How far a student went past a subject's absence limit.</summary>
    Public Enum LimiteFaltasTipo
        _Metade
        Total
        MaisDe
        ExcedeuUm
    End Enum

    ''' <summary>A subject in which a student reached an absence limit: the subject, the limit, the absences and how far.</summary>
    Public Class AtingiuLimitesFaltas
        Public Property Disciplina As String
        Public Property DisciplinaSigla As String
        Public Property Modulo As Modulo
        Public Property Limite As Integer
        Public Property Faltas As Integer
        Public Property Tipo As LimiteFaltasTipo

        ''' <summary>The subject with the absences and the limit, e.g. "MAT (12/10)".</summary>
        Public Function DescricaoDisciplina() As String
            Return If(String.IsNullOrEmpty(DisciplinaSigla), Disciplina, DisciplinaSigla) & " (" & Faltas & "/" & Limite & ")"
        End Function

        ''' <summary>The absences and the limit, e.g. "(12/10)".</summary>
        Public Function DescricaoFaltas() As String
            Return "(" & Faltas & "/" & Limite & ")"
        End Function
    End Class

    Public Class AtingiuLimitesFaltasAluno
        Public Property Aluno As Student
        Public Property Faltas As New List(Of AtingiuLimitesFaltas)
    End Class

    Public NotInheritable Class Utils
        Private Sub New()
        End Sub

        ''' <summary>The names of the moral and religious education subjects, which the averages leave out; read from table dw_disciplina_moral.</summary>
        Public Shared Function NomeDisciplinasMoral() As List(Of String)
            Return DwSql.Q("SELECT nome FROM dw_disciplina_moral ORDER BY nome").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList()
        End Function

        ''' <summary>parte as a percentage of total; 0 when total is 0.</summary>
        Public Shared Function Percent(parte As Double, total As Double) As Double
            If total = 0 Then Return 0
            Return 100.0 * parte / total
        End Function
    End Class

End Namespace
