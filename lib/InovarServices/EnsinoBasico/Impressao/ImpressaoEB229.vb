Imports InovarMais.Core.Shared

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The evaluations of the pupils throughout the year by instrument (EB229).</summary>
    Partial Public Class EB229

        ''' <summary>A pupil of the class.</summary>
        Partial Public Class AlunosTurma
            Public Property IdMatricula As Integer
            Public Property IdAluno As Integer
            Public Property NumeroOrdemTurma As Integer
            Public Property Nome As String = ""
        End Class

        ''' <summary>A subject (or a module of it) of the class.</summary>
        Partial Public Class DisciplinasTurma
            Public Property Disciplina As String = ""
            Public Property IdDisciplina As Integer
            Public Property IdTipoDisciplina As Integer
            Public Property IdGrupoOpcaoDisciplinar As Integer
            Public Property IdModulo As Integer

            Public Sub New(disciplina As String, idDisciplina As Integer, idTipoDisciplina As Integer, idGrupoOpcaoDisciplinar As Integer, idModulo As Integer)
                Me.Disciplina = disciplina
                Me.IdDisciplina = idDisciplina
                Me.IdTipoDisciplina = idTipoDisciplina
                Me.IdGrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar
                Me.IdModulo = idModulo
            End Sub
        End Class

        Private ReadOnly _app As AppItem

        Public Sub New(app As AppItem)
            _app = app
        End Sub

        ''' <summary>The enrolments of a class (of the professional courses for that application), in class order.</summary>
        Public Function GetAlunosTurma(idTurma As Integer) As List(Of AlunosTurma)
            Dim e = If(_app = AppItem.Profissional, "profissional.", "")
            Return Db.Q("SELECT m.pk_matricula, coalesce(m.fk_aluno, 0) AS fk_aluno, coalesce(m.numeroordemturma, 0) AS numero, coalesce(a.nome, '') AS nome FROM " & e & "matricula m " &
                        "LEFT JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, a.nome", "t", idTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New AlunosTurma With {.IdMatricula = Db.I(r, "pk_matricula"), .IdAluno = Db.I(r, "fk_aluno"),
                                                                                   .NumeroOrdemTurma = Db.I(r, "numero"), .Nome = Db.Str(r, "nome")}).ToList()
        End Function

        ''' <summary>
        ''' The evaluations of an enrolment in a subject (module, when not 0) in the school year and
        ''' organisation given (0: any), by date (avaliacaoinstrumento): one row per evaluation with
        ''' the pupil (name, number), the subject (Valor3), the domain (from the domains given) and
        ''' instrument (Valor4) and the grade with its date (Valor5).
        ''' </summary>
        Public Function GetDados(idMatricula As Integer, idTurma As Integer, idDisciplina As Integer, numPautaTurmaProcesso As Boolean, idOrganizacao As Integer, anoLetivo As Integer,
                                 idModulo As Integer, idGrupoOpcaoDisciplinar As Integer, idTipoDisciplina As Integer, dominios As Dictionary(Of Integer, String),
                                 idAluno As Integer, nomeAluno As String, processoAluno As Integer, numeroOrdemTurma As Integer) As List(Of Global.Relatorios.Alunos.EB229.Dados)
            Dim disciplina = CStr(If(Db.S("SELECT nomeextenso FROM " & If(_app = AppItem.Profissional, "profissional.", "") & "disciplina WHERE pk_disciplina = @d", "d", idDisciplina), ""))
            Dim numero = If(numPautaTurmaProcesso, processoAluno, numeroOrdemTurma).ToString()
            Return Db.Q("SELECT coalesce(fk_dominio, 0) AS fk_dominio, coalesce(instrumento, '') AS instrumento, coalesce(nota, '') AS nota, data FROM avaliacaoinstrumento " &
                        "WHERE fk_matricula = @m AND aplicacao = @ap AND fk_disciplina = @d AND (@mo = 0 OR fk_modulo = @mo) AND (@o = 0 OR coalesce(fk_organizacao, 0) = @o) " &
                        "AND (anolectivo IS NULL OR anolectivo = @a) ORDER BY data, pk_avaliacaoinstrumento",
                        "m", idMatricula, "ap", CInt(_app), "d", idDisciplina, "mo", idModulo, "o", idOrganizacao, "a", anoLetivo).Rows.Cast(Of DataRow)() _
                .Select(Function(r)
                            Dim dom = Db.I(r, "fk_dominio")
                            Dim nomeDom = If(dominios IsNot Nothing AndAlso dominios.ContainsKey(dom), dominios(dom), "")
                            Dim dataTxt = If(Db.DN(r, "data").HasValue, Db.DN(r, "data").Value.ToString("dd-MM-yyyy"), "")
                            Return New Global.Relatorios.Alunos.EB229.Dados(nomeAluno, numero, disciplina,
                                                                            If(nomeDom = "", Db.Str(r, "instrumento"), nomeDom & " - " & Db.Str(r, "instrumento")),
                                                                            Db.Str(r, "nota") & If(dataTxt = "", "", " (" & dataTxt & ")"))
                        End Function).ToList()
        End Function

    End Class

End Namespace
