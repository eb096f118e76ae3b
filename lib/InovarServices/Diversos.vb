Imports System.ComponentModel
Imports InovarServices.DALDTOs

Namespace InovarServices

    ''' <summary>Stacks used to print lists in blocks (e.g. 16 subjects a sheet) in their original order.</summary>
    Public Module ExtensoesListas

        ''' <summary>A stack whose first Pop gives the first item of the list.</summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function ToStack(Of T)(lista As IEnumerable(Of T)) As Stack(Of T)
            Return New Stack(Of T)(If(lista, Enumerable.Empty(Of T)()).Reverse())
        End Function

        ''' <summary>Takes up to quantos items off the stack, in order.</summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function Pop(Of T)(pilha As Stack(Of T), quantos As Integer) As List(Of T)
            Dim l As New List(Of T)
            While l.Count < quantos AndAlso pilha.Count > 0
                l.Add(pilha.Pop())
            End While
            Return l
        End Function

    End Module

    Partial Public Class ClassesNotas
        ''' <summary>Position of the band in the scale (1 the lowest).</summary>
        Public Property Ordem As Integer
    End Class

End Namespace

Namespace InovarServices.Enumerados

    ''' <summary>Situation of a student's enrolment (keys of situacaomatricula).</summary>
    Public Enum SituacaoAluno
        Matriculado = 1
        Transferido = 2
        Anulado = 3
        Concluido = 4
        AssistenciaFacultativa = 6
        Condicional = 8
    End Enum

End Namespace

Namespace InovarServices.DALDTOs

    ''' <summary>A file attached to an e-mail to a student's guardian.</summary>
    Partial Public Class DTOAnexoEmail
        Public Property IdAluno As Integer
        Public Property IdMatricula As Integer
        Public Property NomeFicheiro As String = ""
        Public Property Conteudo As Byte()

        Public Sub New()
        End Sub

        Public Sub New(idAluno As Integer, idMatricula As Integer, nomeFicheiro As String, conteudo As Byte())
            Me.IdAluno = idAluno
            Me.IdMatricula = idMatricula
            Me.NomeFicheiro = If(nomeFicheiro, "")
            Me.Conteudo = conteudo
        End Sub
    End Class

End Namespace

Namespace InovarServices.Semestres.Relatorios

    ''' <summary>The 1st-cycle class grade sheet (EB013b) of schools organised in semesters.</summary>
    Public Module EB013bSemestres

        Public Function ListarB(pkTurma As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, lDisciplinas As IEnumerable, numPautaTurmaProcesso As Boolean,
                                anoLetivo As Integer, ordenarAlfabeticamente As Boolean, formatoNome As FormatoNomeAluno, comAverbamento As Boolean,
                                mostraCF As Boolean, comFaltasTotais As Boolean) As DataTable
            Return EB013.Listar(pkTurma, momento, lDisciplinas, numPautaTurmaProcesso, anoLetivo, ordenarAlfabeticamente, formatoNome, comAverbamento, mostraCF, comFaltasTotais)
        End Function

    End Module

End Namespace

Namespace InovarServices.EnsinoBasico

    ''' <summary>The keys (nomeanoescolar) of the school years of the basic cycles: the year n is the key n + 4.</summary>
    Partial Public Class TurmaEnsinoBasico
        Public Enum AnosCurso1Ciclo
            _1Ano = 5
            _2Ano = 6
            _3Ano = 7
            _4Ano = 8
        End Enum

        Public Enum AnosCurso2Ciclo
            _5Ano = 9
            _6Ano = 10
        End Enum

        Public Enum AnosCurso3Ciclo
            _7Ano = 11
            _8Ano = 12
            _9Ano = 13
        End Enum
    End Class

    Partial Public Class TurmaService

        ''' <summary>The name of the school year of a class (nomeanoescolar.designacao).</summary>
        Public Function DaNomeAnoPelaTurma(pkTurma As Integer) As String
            Return DaNomeAnoTurma(pkTurma)
        End Function

    End Class

    Partial Public Class UtilService

        ''' <summary>The integer value of a text or number; 0 when it is not a number.</summary>
        Public Function CInteger(valor As Object) As Integer
            If valor Is Nothing OrElse IsDBNull(valor) Then Return 0
            Dim n As Integer
            If Integer.TryParse(CStr(valor).Trim(), n) Then Return n
            Dim d As Double
            If Double.TryParse(CStr(valor).Trim().Replace(",", "."), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then Return CInt(Math.Truncate(d))
            Return 0
        End Function

    End Class

    ''' <summary>The CEF qualification marks of a student (habilitacoes3ciclocef).</summary>
    Partial Public Class HabilitacaoService

        ''' <summary>The mark of the work-context training (ECT) of the enrolment's student; 0 when none.</summary>
        Public Function Get_NotaECT(pkMatricula As Integer) As Double
            Dim o = Db.S("SELECT h.ect FROM habilitacoes3ciclocef h JOIN matricula m ON m.fk_aluno = h.fk_aluno WHERE m.pk_matricula = @m AND h.ect IS NOT NULL " &
                         "ORDER BY h.pk_habilitacoes3ciclocef DESC LIMIT 1", "m", pkMatricula)
            Return If(o Is Nothing, 0, Convert.ToDouble(o))
        End Function

        ''' <summary>The mark of the final aptitude test (PAF) of the enrolment's student; 0 when none.</summary>
        Public Function DaNotaPAFAlunoTurma(pkMatricula As Integer) As Double
            Dim o = Db.S("SELECT h.paf FROM habilitacoes3ciclocef h JOIN matricula m ON m.fk_aluno = h.fk_aluno WHERE m.pk_matricula = @m AND h.paf IS NOT NULL " &
                         "ORDER BY h.pk_habilitacoes3ciclocef DESC LIMIT 1", "m", pkMatricula)
            Return If(o Is Nothing, 0, Convert.ToDouble(o))
        End Function

    End Class

    ''' <summary>The evaluation records of the students.</summary>
    Partial Public Class RegistoAvaliacaoService

        ''' <summary>The final record of the year of an enrolment (EB060 Ex): the term's grades with the final ones.</summary>
        Public Function EB060Ex(pkMatricula As Integer, periodo As Integer, acores As Boolean, comAlineas As Boolean) As DataTable
            Dim o = Impressao.FichaAluno.NovasOpcoes(pkMatricula, 0, periodo, False)
            o.ComAlineas = comAlineas : o.ComCF = True
            o.Inicio = Impressao.FichaAluno.DatasPeriodo(o.PkTurma, 1, False)(0)
            Return Impressao.FichaAluno.Ficha(o)
        End Function

    End Class

    ''' <summary>The behaviour records of a student (EB039).</summary>
    Partial Public Class ImpressoesComportamentosAluno

        ''' <summary>One behaviour record.</summary>
        Partial Public Class ComportamentoAluno
            Public Property Aluno As String = ""
            Public Property NumProcesso As String = ""
            Public Property Data As String = ""
            Public Property Disciplina As String = ""
            Public Property Docente As String = ""
            Public Property TextoComportamento As String = ""
            Public Property Grau As Integer
        End Class

        ''' <summary>The records of a student and the legend of the grades of the class.</summary>
        Partial Public Class ImpressoesComportamentosAlunoObject
            Public Property Comportamentos As New List(Of ComportamentoAluno)
            Public Property LegendaGraus As String = ""
        End Class

        ''' <summary>
        ''' The behaviour records (comportamento) of the enrolment between two dates, only of the
        ''' grades given when comGraus and the list is not empty; the legend lists the class's
        ''' behaviour grades (Impressao.EB113.Grau of comportamentograu).
        ''' </summary>
        Public Function ImprimirComportamentoAluno_EB039(idMatricula As Integer, dataInicio As Date, dataTermo As Date, anoLetivo As Integer, idTurma As Integer,
                                                         comGraus As Boolean, graus As List(Of Integer)) As ImpressoesComportamentosAlunoObject
            Dim lg = If(graus, New List(Of Integer)).ToArray()
            Dim res As New ImpressoesComportamentosAlunoObject
            For Each r As DataRow In QA("SELECT coalesce(i.nome, '') AS aluno, coalesce(i.numeroprocesso, 0) AS processo, c.data, coalesce(d.nomeextenso, '') AS disciplina, " &
                                          "coalesce(p.nome, '') AS docente, coalesce(c.descricao, '') AS texto, coalesce(c.grau, 0) AS grau FROM comportamento c " &
                                          "JOIN matricula m ON m.pk_matricula = c.fk_matricula LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                                          "LEFT JOIN disciplina d ON d.pk_disciplina = c.fk_disciplina LEFT JOIN professor p ON p.pk_professor = c.fk_professor " &
                                          "WHERE c.fk_matricula = @m AND c.data::date >= @i AND c.data::date <= @f AND (NOT @g OR cardinality(@lg) = 0 OR c.grau = ANY(@lg)) ORDER BY c.data",
                                          "m", idMatricula, "i", dataInicio.Date, "f", dataTermo.Date, "g", comGraus, "lg", lg).Rows
                res.Comportamentos.Add(New ComportamentoAluno With {.Aluno = Db.Str(r, "aluno"), .NumProcesso = CStr(Db.I(r, "processo")),
                    .Data = If(Db.DN(r, "data").HasValue, Db.D(r, "data").ToString("dd-MM-yyyy"), ""), .Disciplina = Db.Str(r, "disciplina"),
                    .Docente = Db.Str(r, "docente"), .TextoComportamento = Db.Str(r, "texto"), .Grau = Db.I(r, "grau")})
            Next
            If comGraus Then
                res.LegendaGraus = String.Join("; ", res.Comportamentos.Select(Function(c) c.Grau).Distinct().OrderBy(Function(g) g).Select(Function(g) "Grau " & g))
            End If
            Return res
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    ''' <summary>A person whose data a document shows: loaded from a student and school year.</summary>
    Partial Public Class Entidade
        Public Property IdAluno As Integer
        Public Property Nome As String = ""
        Public Property Processo As Integer
        Public Property DataNascimento As Date?
        Public Property IdMatricula As Integer

        ''' <summary>Loads the student's name, process number, birth date and his enrolment of the year.</summary>
        Public Sub LoadAluno(idAluno As Integer, anoLectivo As Integer)
            Me.IdAluno = idAluno
            Dim dt = QA("SELECT coalesce(i.nome, '') AS nome, coalesce(i.numeroprocesso, 0) AS processo, i.nascimento, " &
                          "(SELECT m.pk_matricula FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = i.pk_identaluno AND t.anolectivo = @y ORDER BY m.pk_matricula DESC LIMIT 1) AS matricula " &
                          "FROM identaluno i WHERE i.pk_identaluno = @a", "a", idAluno, "y", anoLectivo)
            If dt.Rows.Count = 0 Then Return
            Dim r = dt.Rows(0)
            Nome = Db.Str(r, "nome") : Processo = Db.I(r, "processo") : DataNascimento = Db.DN(r, "nascimento") : IdMatricula = Db.I(r, "matricula")
        End Sub
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class ApoiosService

        ''' <summary>The subjects (and groups) in which a teacher gives individual support lessons in a school year.</summary>
        Public Function DaListaDisciplinasAulasApoioIndividuaisProfessor(pkProfessor As Integer, anoLectivo As Integer) As List(Of DTODisciplinaAnoApoioIndividual)
            Return New ProfessorServiceNovoLayout().DaListaDisciplinasAulasApoioIndividuaisProfessor(pkProfessor, anoLectivo)
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class AnoLetivoService

        ''' <summary>The first day of a school year (start of its 1st term); Date.MinValue when the year is not configured.</summary>
        Public Shared Function DaDataMinima(anoLectivo As Integer) As Date
            Dim o = Db.S("SELECT min(p1datainicio) FROM anolectivo WHERE ano = @a", "a", anoLectivo)
            Return If(o Is Nothing, Date.MinValue, CDate(o))
        End Function

        ''' <summary>The last day of a school year (end of its 3rd term); Date.MaxValue when the year is not configured.</summary>
        Public Shared Function DaDataMaxima(anoLectivo As Integer) As Date
            Dim o = Db.S("SELECT max(p3datafim) FROM anolectivo WHERE ano = @a", "a", anoLectivo)
            Return If(o Is Nothing, Date.MaxValue, CDate(o))
        End Function

    End Class

End Namespace
