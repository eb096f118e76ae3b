Imports InovarServices.DTODominiosEParametros

Namespace InovarServices.DTODominiosEParametros

    ''' <summary>A student of an interim parameters sheet.</summary>
    Public Class AlunoPauta
        Public Property IdMatricula As Integer
        Public Property NomeAluno As String = ""
        Public Property Ordem As Integer
        Public Property Processo As Integer
    End Class

    ''' <summary>A parameter of a domain and the student's grade in it.</summary>
    Public Class ParametroAluno
        Public Property IDParametro As Integer
        Public Property Parametro As String = ""
        Public Property Nota As String = ""
        Public Property NotaDescritiva As String = ""
    End Class

    ''' <summary>A domain (area of parameters) of the subject, with the student's parameters.</summary>
    Public Class DominioAluno
        Public Property IDDominio As Integer
        Public Property Dominio As String = ""
        Public Property Parametros As New List(Of ParametroAluno)
    End Class

    ''' <summary>One student's line of the sheet: the student and his domains.</summary>
    Public Class LinhaPautaDominios
        Public Property Aluno As New AlunoPauta
        Public Property Dominios As New List(Of DominioAluno)
    End Class

    ''' <summary>The interim sheet of domains and parameters of a subject: one line per student.</summary>
    Public Class PautaDominiosEParametros
        Inherits List(Of LinhaPautaDominios)

        Public Property OrdenarAlfabeticamente As Boolean
        Public Property NumPautaProcesso As Boolean

        ''' <summary>Sorts the students by name, process number or class number, as the sheet's flags say.</summary>
        Public Sub SetStudentsSorted(nome As Func(Of LinhaPautaDominios, String), numero As Func(Of LinhaPautaDominios, Integer), processo As Func(Of LinhaPautaDominios, Integer))
            Dim l As List(Of LinhaPautaDominios) = Me
            GLOBAL_.UtilService.SetStudentsSorted(l, nome, Function(x) CObj(numero(x)), Function(x) CObj(processo(x)), OrdenarAlfabeticamente, NumPautaProcesso)
        End Sub
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    ''' <summary>The interim evaluation by domains and parameters of the subjects (parametrocurriculodisciplina, avaliacaoparametro).</summary>
    Partial Public Class DominiosEParametrosIntercalares

        ''' <summary>
        ''' For the subject of the shifts (ofertaturno), the students of its class with, per domain
        ''' (area of parameters) of the subject's curriculum line, the parameters of the school year
        ''' and each student's grade in them in the period. aluno filters by student name (all when "").
        ''' </summary>
        Public Function LoadParametrosEDominios(idsOfertaTurno As List(Of Integer), periodo As Integer, anoLectivo As Integer, aluno As String, fkAno As Integer) As PautaDominiosEParametros
            Dim pauta As New PautaDominiosEParametros
            Dim ids = Db.Arr(If(idsOfertaTurno, New List(Of Integer)))
            Dim parametros = Db.Q("SELECT DISTINCT p.pk_parametrocurriculodisciplina AS id, coalesce(p.parametro, '') AS parametro, coalesce(p.ordem, 0) AS ordem, " &
                                  "coalesce(a.pk_areaparametrocurriculodisciplina, 0) AS iddominio, coalesce(a.nome, '') AS dominio, coalesce(a.ordem, 0) AS ordemdominio " &
                                  "FROM ofertaturno ot JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular " &
                                  "JOIN parametrocurriculodisciplina p ON p.fk_matrizcurricular = oc.fk_matrizcurricular " &
                                  "LEFT JOIN areaparametrocurriculodisciplina a ON a.pk_areaparametrocurriculodisciplina = p.fk_areaparametrocurriculodisciplina " &
                                  "WHERE ot.pk_ofertaturno = ANY(@o) AND (p.anolectivo IS NULL OR p.anolectivo = @a) ORDER BY ordemdominio, dominio, ordem, parametro", "o", ids, "a", anoLectivo)
            Dim alunos = Db.Q("SELECT DISTINCT m.pk_matricula, coalesce(i.nome, '') AS nome, coalesce(m.numeroordemturma, 0) AS ordem, coalesce(i.numeroprocesso, 0) AS processo " &
                              "FROM ofertaturno ot JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular JOIN matricula m ON m.fk_turma = oc.fk_turma " &
                              "JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE ot.pk_ofertaturno = ANY(@o) AND (@ano = 0 OR coalesce(m.fk_anonaturma, @ano) = @ano) " &
                              "AND (@n = '' OR i.nome ILIKE '%' || @n || '%') ORDER BY ordem, nome", "o", ids, "ano", fkAno, "n", If(aluno, ""))
            Dim notas As New Dictionary(Of String, String)
            For Each r As DataRow In Db.Q("SELECT ap.fk_matricula, ap.fk_parametrocurriculodisciplina, coalesce(ap.nota, '') AS nota FROM avaliacaoparametro ap " &
                                          "WHERE ap.fk_matricula = ANY(@m) AND ap.periodo = @p", "m", alunos.Rows.Cast(Of DataRow)().Select(Function(x) Db.I(x, "pk_matricula")).ToArray(), "p", periodo).Rows
                notas(Db.I(r, "fk_matricula") & "|" & Db.I(r, "fk_parametrocurriculodisciplina")) = Db.Str(r, "nota").Trim()
            Next
            Dim descricoes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each r As DataRow In Db.Q("SELECT DISTINCT coalesce(valor, '') AS valor, coalesce(descricao, '') AS descricao FROM tipoavaliacao WHERE coalesce(activo, true) AND coalesce(valor, '') <> ''").Rows
                descricoes(Db.Str(r, "valor").Trim()) = Db.Str(r, "descricao").Trim()
            Next
            For Each a As DataRow In alunos.Rows
                Dim pkMat = Db.I(a, "pk_matricula")
                Dim linha As New LinhaPautaDominios With {.Aluno = New AlunoPauta With {.IdMatricula = pkMat, .NomeAluno = Db.Str(a, "nome"), .Ordem = Db.I(a, "ordem"), .Processo = Db.I(a, "processo")}}
                For Each g In parametros.Rows.Cast(Of DataRow)().GroupBy(Function(x) Db.I(x, "iddominio"))
                    Dim dom As New DominioAluno With {.IDDominio = g.Key, .Dominio = Db.Str(g.First(), "dominio")}
                    For Each p In g
                        Dim nota = ""
                        notas.TryGetValue(pkMat & "|" & Db.I(p, "id"), nota)
                        nota = If(nota, "")
                        dom.Parametros.Add(New ParametroAluno With {.IDParametro = Db.I(p, "id"), .Parametro = Db.Str(p, "parametro"), .Nota = nota,
                                                                    .NotaDescritiva = If(descricoes.ContainsKey(nota), descricoes(nota), nota)})
                    Next
                    linha.Dominios.Add(dom)
                Next
                pauta.Add(linha)
            Next
            Return pauta
        End Function

    End Class

End Namespace
