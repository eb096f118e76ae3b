' The class plan: the sections that a plan configures and the answers that each class gives.
Imports InovarDal.IdentOrmModel

Namespace InovarDal.DataAcessFactorys

    ''' <summary>Builds rows of cells from (row, column, text) rows.</summary>
    Friend NotInheritable Class Celulas
        ''' <summary>
        ''' Rows are sorted by linha and then coluna, and gaps are filled with "". For example,
        ''' cells (0,0,"a"), (0,2,"c") and (2,1,"x") give [["a","","c"], [], ["","x"]]. A NULL linha
        ''' or coluna counts as 0, and NULL text becomes "".
        ''' </summary>
        Public Shared Function Tabela(rows As IEnumerable(Of DataRow)) As List(Of List(Of String))
            Dim t As New List(Of List(Of String))
            For Each r In rows.OrderBy(Function(x) DalSql.V(Of Integer)(x, "linha")).ThenBy(Function(x) DalSql.V(Of Integer)(x, "coluna"))
                Dim linha = DalSql.V(Of Integer)(r, "linha")
                Dim coluna = DalSql.V(Of Integer)(r, "coluna")
                ' Adds empty rows up to linha, so a skipped row becomes an empty list.
                While t.Count <= linha
                    t.Add(New List(Of String))
                End While
                ' Pads the row up to the column with "". A second cell with the same (linha,
                ' coluna) is not padded; it is appended and lands one column further right.
                While t(linha).Count < coluna
                    t(linha).Add("")
                End While
                t(linha).Add(If(DalSql.V(Of String)(r, "texto"), ""))
            Next
            Return t
        End Function
    End Class

    ''' <summary>
    ''' Loads a plan's sections and then, with one extra query, the template cells of all of them.
    ''' </summary>
    Public NotInheritable Class ConfigPlanoTurmaFactory

        Private Sub New()
        End Sub

        ''' <summary>The sections of a plan, with their template tables.</summary>
        Public Shared Function [Get](idPlano As Integer) As List(Of ConfiguradorPlanoTurma)
            ' Sections come in their configured ordem, with the key breaking ties.
            Dim dt = DalSql.Q(DalSql.Ident, "SELECT pk_configuradorplanoturma, fk_plano, descricao, prettyname, seccao, tipo, ordem, ativo, landscape, primeiralinhacabecalho " &
                              "FROM configuradorplanoturma WHERE fk_plano = @plano ORDER BY ordem, pk_configuradorplanoturma", "plano", idPlano)
            ' seccao and tipo are integers in the table and are converted to their enums by
            ' DalSql.V.
            Dim l = dt.Rows.Cast(Of DataRow)().Select(Function(r) New ConfiguradorPlanoTurma With {
                .Id = DalSql.V(Of Integer)(r, "pk_configuradorplanoturma"),
                .IdPlano = DalSql.V(Of Integer)(r, "fk_plano"),
                .Descricao = DalSql.V(Of String)(r, "descricao"),
                .PrettyName = DalSql.V(Of String)(r, "prettyname"),
                .Seccao = DalSql.V(Of ConfiguradorPlanoTurma.Seccoes)(r, "seccao"),
                .Tipo = DalSql.V(Of ConfiguradorPlanoTurma.Tipos)(r, "tipo"),
                .Ordem = DalSql.V(Of Integer)(r, "ordem"),
                .Ativo = DalSql.V(Of Boolean)(r, "ativo"),
                .Landscape = DalSql.V(Of Boolean)(r, "landscape"),
                .PrimeiraLinhaCabecalho = DalSql.V(Of Boolean)(r, "primeiralinhacabecalho")}).ToList()
            ' With no sections, the cell query is skipped and an empty list is returned.
            If l.Count > 0 Then
                ' The cells are unordered here; Celulas.Tabela sorts them per section.
                Dim cel = DalSql.Q(DalSql.Ident, "SELECT fk_configuradorplanoturma, linha, coluna, texto FROM configuradorplanoturmacelula WHERE fk_configuradorplanoturma = ANY(@ids)",
                                   "ids", l.Select(Function(c) c.Id).ToArray()).Rows.Cast(Of DataRow)().ToList()
                For Each c In l
                    Dim id = c.Id
                    ' Each section scans the shared cell list for its own rows. A section with no
                    ' cells gets an empty table.
                    c.DadosTabela = Celulas.Tabela(cel.Where(Function(r) DalSql.V(Of Integer)(r, "fk_configuradorplanoturma") = id))
                Next
            End If
            Return l
        End Function

    End Class

    ''' <summary>
    ''' Loads a class's answers and, for all of them at once, their table cells and their
    ''' per-student rows.
    ''' </summary>
    Public NotInheritable Class ComentarioPlanoTurmaFactory

        Private Sub New()
        End Sub

        ''' <summary>The class's answers to the sections of its plan, in the application.</summary>
        Public Shared Function [Get](idTurma As Integer, aplicacao As Integer) As List(Of ComentariosPlanoTurma)
            ' Filters by class and application, so the same plan answered in another application
            ' is not mixed in.
            Dim dt = DalSql.Q(DalSql.Ident, "SELECT pk_comentarioplanoturma, fk_configuradorplanoturma, comentario FROM comentarioplanoturma " &
                              "WHERE fk_turma = @turma AND aplicacao = @app ORDER BY pk_comentarioplanoturma", "turma", idTurma, "app", aplicacao)
            Dim l = dt.Rows.Cast(Of DataRow)().Select(Function(r) New ComentariosPlanoTurma With {
                .Id = DalSql.V(Of Integer)(r, "pk_comentarioplanoturma"),
                .IdConfigurador = DalSql.V(Of Integer)(r, "fk_configuradorplanoturma"),
                .Comentario = DalSql.V(Of String)(r, "comentario")}).ToList()
            If l.Count > 0 Then
                ' The same key array feeds both child queries.
                Dim ids = l.Select(Function(c) c.Id).ToArray()
                Dim cel = DalSql.Q(DalSql.Ident, "SELECT fk_comentarioplanoturma, linha, coluna, texto FROM comentarioplanoturmacelula WHERE fk_comentarioplanoturma = ANY(@ids)",
                                   "ids", ids).Rows.Cast(Of DataRow)().ToList()
                ' Ordering by fk_matricula and then coluna matters. GroupBy keeps that order, so
                ' groups come by enrolment and the columns inside each group ascend, as the
                ' padding loop below requires.
                Dim alunos = DalSql.Q(DalSql.Ident, "SELECT fk_comentarioplanoturma, fk_matricula, coluna, texto FROM comentarioplanoturmaaluno WHERE fk_comentarioplanoturma = ANY(@ids) ORDER BY fk_matricula, coluna",
                                      "ids", ids).Rows.Cast(Of DataRow)().ToList()
                For Each c In l
                    Dim id = c.Id
                    c.DadosTabela = Celulas.Tabela(cel.Where(Function(r) DalSql.V(Of Integer)(r, "fk_comentarioplanoturma") = id))
                    For Each g In alunos.Where(Function(r) DalSql.V(Of Integer)(r, "fk_comentarioplanoturma") = id).GroupBy(Function(r) DalSql.V(Of Integer)(r, "fk_matricula"))
                        ' One LinhaAluno per enrolment, added in ascending enrolment order.
                        Dim linha As New ComentariosPlanoTurma.LinhaAluno With {.IdMatricula = g.Key}
                        For Each r In g
                            Dim coluna = DalSql.V(Of Integer)(r, "coluna")
                            ' As in Celulas.Tabela: columns 0 and 2 give ["a", "", "c"], and a
                            ' repeated column is appended after the first.
                            While linha.Linhas.Count < coluna
                                linha.Linhas.Add("")
                            End While
                            linha.Linhas.Add(If(DalSql.V(Of String)(r, "texto"), ""))
                        Next
                        ' DadosTabelaAlunos is used without a check for Nothing. An answer with no
                        ' student rows leaves it as constructed.
                        c.DadosTabelaAlunos.Add(linha)
                    Next
                Next
            End If
            Return l
        End Function

    End Class

End Namespace
