Namespace InovarServices.GLOBAL_.Profissional

    ''' <summary>A module of a subject of a professional course (table profissional.modulocurricular).</summary>
    Partial Public Class DTOModuloProfissional
        Public Property Pk_ModuloCurricular As Integer
        Public Property Codigo As String = ""
        Public Property Numero As Integer
        Public Property Designacao As String = ""
        Public Property Ano As Integer
        Public Property UFCD As Boolean
    End Class

    ''' <summary>The courses of the professional teaching seen from the other applications.</summary>
    Partial Public Class ProfissionalCursoService

        ''' <summary>
        ''' The modules of a subject (of its option group, when not 0) in the curriculum of a course
        ''' offer; apenasUFCD keeps only the short training units; ordemNatural orders them by their
        ''' number, else by code; soComCriterios keeps only those with evaluation criteria (v2) in
        ''' the school year.
        ''' </summary>
        Public Shared Function GetListaModulosProfissional(idOfertaCurso As Integer, idDisciplina As Integer, idGrupoOpcaoDisciplinar As Integer, apenasUFCD As Boolean,
                                                           anoLetivo As Integer, ordemNatural As Boolean, soComCriterios As Boolean) As List(Of DTOModuloProfissional)
            Return Db.Q("SELECT DISTINCT mo.pk_modulocurricular, coalesce(mo.codigo, '') AS codigo, coalesce(mo.numero, 0) AS numero, coalesce(mo.designacao, '') AS designacao, " &
                        "coalesce(dc.ano, 0) AS ano, coalesce(mo.ufcd, false) AS ufcd " &
                        "FROM profissional.modulocurricular mo JOIN profissional.distribuicaocurricular dc ON dc.pk_distribuicaocurricular = mo.fk_distribuicaocurricular " &
                        "JOIN profissional.matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular " &
                        "WHERE mc.fk_curso = (SELECT oc.fk_curso FROM profissional.ofertacurso oc WHERE oc.pk_ofertacurso = @o) AND mc.fk_disciplina = @d " &
                        "AND (@g = 0 OR mc.fk_grupoopcaodisciplinar = @g) AND (NOT @u OR coalesce(mo.ufcd, false)) " &
                        "AND (NOT @c OR EXISTS (SELECT 1 FROM criteriosavalv2 cr WHERE cr.fk_curso = @o AND cr.fk_modulo = mo.pk_modulocurricular AND (@a = 0 OR cr.anoletivo = @a))) " &
                        "ORDER BY " & If(ordemNatural, "3, 2", "2, 3"), "o", idOfertaCurso, "d", idDisciplina, "g", idGrupoOpcaoDisciplinar, "u", apenasUFCD, "c", soComCriterios, "a", anoLetivo) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOModuloProfissional With {
                    .Pk_ModuloCurricular = Db.I(r, "pk_modulocurricular"),
                    .Codigo = Db.Str(r, "codigo"),
                    .Numero = Db.I(r, "numero"),
                    .Designacao = Db.Str(r, "designacao"),
                    .Ano = Db.I(r, "ano"),
                    .UFCD = Db.B(r, "ufcd")}).ToList()
        End Function

        ''' <summary>The name of the course of a course offer (or of the course, when the key is a course's); "" when none.</summary>
        Public Shared Function GetNomeCursoPelaOfertaCurso(idOfertaCurso As Integer) As String
            Dim o = Db.S("SELECT c.designacao FROM profissional.ofertacurso oc JOIN profissional.curso c ON c.pk_curso = oc.fk_curso WHERE oc.pk_ofertacurso = @o", "o", idOfertaCurso)
            If o Is Nothing Then o = Db.S("SELECT designacao FROM profissional.curso WHERE pk_curso = @o", "o", idOfertaCurso)
            Return If(o Is Nothing, "", CStr(o))
        End Function

    End Class

    ''' <summary>The modules of the professional courses.</summary>
    Partial Public Class ProfissionalModulosService

        ''' <summary>A module as printed: its code (or number) and name.</summary>
        Public Shared Function DaNomeDoModulo(idModulo As Integer) As String
            Dim dt = Db.Q("SELECT coalesce(nullif(codigo, ''), numero::varchar, '') AS codigo, coalesce(designacao, '') AS designacao FROM profissional.modulocurricular WHERE pk_modulocurricular = @m", "m", idModulo)
            If dt.Rows.Count = 0 Then Return ""
            Dim c = Db.Str(dt.Rows(0), "codigo"), d = Db.Str(dt.Rows(0), "designacao")
            Return If(c = "", d, c & " - " & d)
        End Function

        ''' <summary>
        ''' The modules distributed to a subject of a class (of a training component, when not 0):
        ''' PK_Modulo, Codigo, Numero, Modulo; in their natural order (number) or by code. The
        ''' school is the class's.
        ''' </summary>
        Public Shared Function DaModulosDaDisciplinaDaTurmaByComponente(idTurma As Integer, idDisciplina As Integer, ordemNatural As Boolean, idEscola As Integer, idComponenteFormacao As Integer) As DataTable
            Return Db.Q("SELECT DISTINCT mo.pk_modulocurricular AS ""PK_Modulo"", coalesce(mo.codigo, '') AS ""Codigo"", coalesce(mo.numero, 0) AS ""Numero"", coalesce(mo.designacao, '') AS ""Modulo"" " &
                        "FROM profissional.distribuicaomodulo dm JOIN profissional.modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular " &
                        "JOIN profissional.ofertacurricular oc ON oc.pk_ofertacurricular = dm.fk_ofertacurricular " &
                        "JOIN profissional.distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                        "JOIN profissional.matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular " &
                        "WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d AND (@c = 0 OR mc.fk_componenteformacao = @c) ORDER BY " & If(ordemNatural, "3, 2", "2, 3"),
                        "t", idTurma, "d", idDisciplina, "c", idComponenteFormacao)
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class UtilService

        ''' <summary>
        ''' Sorts a list of pupils in place: by name when ordenarAlfabeticamente, else by process
        ''' number when numPautaProcesso, else by class number (then name).
        ''' </summary>
        Public Shared Sub SetStudentsSorted(Of T)(lista As List(Of T), nome As Func(Of T, String), numero As Func(Of T, Object), processo As Func(Of T, Object), ordenarAlfabeticamente As Boolean, numPautaProcesso As Boolean)
            If lista Is Nothing OrElse lista.Count < 2 Then Return
            Dim ordenada As List(Of T)
            Dim cmp = StringComparer.Create(New Globalization.CultureInfo("pt-PT"), True)
            If ordenarAlfabeticamente Then
                ordenada = lista.OrderBy(Function(x) If(nome(x), ""), cmp).ToList()
            ElseIf numPautaProcesso Then
                ordenada = lista.OrderBy(Function(x) Val(If(processo(x), 0))).ThenBy(Function(x) If(nome(x), ""), cmp).ToList()
            Else
                ordenada = lista.OrderBy(Function(x) Val(If(numero(x), 0))).ThenBy(Function(x) If(nome(x), ""), cmp).ToList()
            End If
            lista.Clear()
            lista.AddRange(ordenada)
        End Sub

    End Class

End Namespace

Namespace InovarServices

    Partial Public Class FaltaSumarios

        Partial Public Class DTOSumarioAtividNletivasNelaborados
            ''' <summary>For EB132: the day marked "(Faltou)" when the teacher was absent, else Nothing (the row prints as it is).</summary>
            Public Function ValidaParaEB132() As String
                If professorFaltou Then Return DataSumario & " (Faltou)"
                Return Nothing
            End Function
        End Class

    End Class

End Namespace
