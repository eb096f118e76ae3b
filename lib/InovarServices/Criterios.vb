Imports InovarMais.Core.Shared
Imports InovarDal.IdentOrmModel

Namespace InovarServices

    ''' <summary>Whether the evaluation modules of 2021 (organisations of terms and semesters per class) are in use.</summary>
    Partial Public Class NovosModulos

        ''' <summary>True when the active school year (anolectivo.activo) is 2021/22 or later.</summary>
        Public Shared Function Is2021() As Boolean
            Return Db.Int("SELECT coalesce(max(ano), 0) FROM anolectivo WHERE activo") >= 2021
        End Function

    End Class

    ''' <summary>The evaluation instruments: the level and the domains of a class.</summary>
    Partial Public Class InstrumentosDeAvaliacao

        ''' <summary>
        ''' The teaching level of a class (turma.fk_nivelensino, else the level of its school year);
        ''' a class of the professional courses is of the secondary level.
        ''' </summary>
        Public Shared Function GetIDNivelEnsinoTurma(idTurma As Integer, app As AppItem) As Integer
            If app = AppItem.Profissional Then Return CInt(InovarServices.EnsinoBasico.NivelEnsino.Secundario)
            Return Db.Int("SELECT coalesce(t.fk_nivelensino, n.fk_nivelensino, 0) FROM turma t LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano WHERE t.pk_turma = @t", "t", idTurma)
        End Function

        ''' <summary>The evaluation domains (key, name) of the course of a class in a school year.</summary>
        Public Shared Function GetDominiosDaTurma(idTurma As Integer, anoLetivo As Integer, app As AppItem) As Dictionary(Of Integer, String)
            Return CriteriosDeAvaliacao.DominiosHelper.GetDominios(CriteriosV2.Service.CursoDaTurma(idTurma, app), anoLetivo, app)
        End Function

    End Class

End Namespace

Namespace InovarServices.CriteriosDeAvaliacao

    ''' <summary>The evaluation domains of the courses (table dominio).</summary>
    Partial Public Class DominiosHelper

        ''' <summary>
        ''' The domains (key, name) of a course (a course offer in the professional courses) in a
        ''' school year (every year when 0): those of the course and those its criteria use.
        ''' </summary>
        Public Shared Function GetDominios(idCurso As Integer, anoLetivo As Integer, app As AppItem) As Dictionary(Of Integer, String)
            Return Db.Q("SELECT d.pk_dominio, coalesce(d.designacao, '') AS designacao FROM dominio d " &
                        "WHERE (d.fk_curso = @c AND (@a = 0 OR d.anoletivo IS NULL OR d.anoletivo = @a) AND coalesce(d.aplicacao, @app) = @app) " &
                        "OR d.pk_dominio IN (SELECT c.fk_dominio FROM criteriosavalv2 c WHERE c.fk_curso = @c AND (@a = 0 OR c.anoletivo = @a) AND c.aplicacao = @app) " &
                        "ORDER BY coalesce(d.ordem, 0), d.pk_dominio", "c", idCurso, "a", anoLetivo, "app", CInt(app)) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_dominio"), Function(r) Db.Str(r, "designacao"))
        End Function

    End Class

End Namespace

Namespace InovarServices.CriteriosV2

    ''' <summary>A module of a subject of a curriculum, for the criteria of the courses by modules (CEF, professional).</summary>
    Partial Public Class HelperDisciplinasCurriculo
        Public Property IDDisciplina As Integer
        Public Property Disciplina As String = ""
        Public Property Ano As Integer
        Public Property IDModulo As Integer
        Public Property NumeroModulo As Integer
        ''' <summary>The module as printed ("Módulo 1 - Designação").</summary>
        Public Property Modulo As String = ""
    End Class

    ''' <summary>The evaluation criteria, version 2 (table criteriosavalv2).</summary>
    Partial Public Class Service

        ''' <summary>The course of a class: turma.fk_curso, or the course offer of a professional class.</summary>
        Public Shared Function CursoDaTurma(idTurma As Integer, app As AppItem) As Integer
            If app = AppItem.Profissional Then Return Db.Int("SELECT coalesce(numeroofertacurso, 0) FROM profissional.turma WHERE pk_turma = @t", "t", idTurma)
            Return Db.Int("SELECT coalesce(fk_curso, 0) FROM turma WHERE pk_turma = @t", "t", idTurma)
        End Function

        Private Shared Function AnoDaTurma(idTurma As Integer, app As AppItem) As Integer
            Return Db.Int("SELECT coalesce(anolectivo, 0) FROM " & If(app = AppItem.Profissional, "profissional.", "") & "turma WHERE pk_turma = @t", "t", idTurma)
        End Function

        ''' <summary>True when the course of the class has criteria for its school year and the organisation given (0: none) in the application.</summary>
        Public Shared Function TemCriteriosConfigurados(idTurma As Integer, idOrganizacao As Integer, app As AppItem) As Boolean
            Return InovarDal.DataAcessFactorys.CriteriosFactory.ExistCriteriosNoCurso(CursoDaTurma(idTurma, app), AnoDaTurma(idTurma, app), idOrganizacao, CInt(app))
        End Function

        ''' <summary>The criteria of a course (course offer) for a school year and organisation in the application.</summary>
        Public Shared Function [Get](idOfertaCurso As Integer, anoLetivo As Integer, idOrganizacao As Integer, app As AppItem) As List(Of CriteriosAvalV2)
            Return InovarDal.DataAcessFactorys.CriteriosV2Factory.GetCriterios(idOfertaCurso, anoLetivo, idOrganizacao, CInt(app))
        End Function

        ''' <summary>
        ''' The modules of each subject (key) of a curriculum, by year and number. In the professional
        ''' courses they are those of the curricular distribution; elsewhere those of the matrix
        ''' (modulomatrizcurricular). soComCriterios keeps only the modules that have criteria in the
        ''' school year.
        ''' </summary>
        Public Shared Function GetDisciplinasAnosCurriculoHelper(idCurriculo As Integer, anoLetivo As Integer, soComCriterios As Boolean, app As AppItem) As Dictionary(Of Integer, List(Of HelperDisciplinasCurriculo))
            Dim sqlText As String
            If app = AppItem.Profissional Then
                sqlText = "SELECT mc.fk_disciplina, coalesce(d.nomeextenso, '') AS disciplina, coalesce(dc.ano, 0) AS ano, mo.pk_modulocurricular AS idmodulo, coalesce(mo.numero, 0) AS numero, coalesce(mo.designacao, '') AS designacao " &
                          "FROM profissional.matrizcurricular mc JOIN profissional.distribuicaocurricular dc ON dc.fk_matrizcurricular = mc.pk_matrizcurricular " &
                          "JOIN profissional.modulocurricular mo ON mo.fk_distribuicaocurricular = dc.pk_distribuicaocurricular LEFT JOIN profissional.disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                          "WHERE mc.fk_curso = @c"
            Else
                sqlText = "SELECT mc.fk_disciplina, coalesce(d.nomeextenso, '') AS disciplina, coalesce(mo.ano, 0) AS ano, mo.pk_modulomatrizcurricular AS idmodulo, coalesce(mo.numero, 0) AS numero, coalesce(mo.designacao, '') AS designacao " &
                          "FROM modulomatrizcurricular mo JOIN matrizcurricular mc ON mc.pk_matrizcurricular = mo.fk_matrizcurricular LEFT JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                          "WHERE mo.fk_curso = @c"
            End If
            sqlText &= " AND (NOT @s OR EXISTS (SELECT 1 FROM criteriosavalv2 cr WHERE cr.fk_curso = @c AND cr.fk_modulo = mo." & If(app = AppItem.Profissional, "pk_modulocurricular", "pk_modulomatrizcurricular") &
                       " AND (@a = 0 OR cr.anoletivo = @a) AND cr.aplicacao = @app)) ORDER BY 1, 3, 5"
            Return Db.Q(sqlText, "c", idCurriculo, "s", soComCriterios, "a", anoLetivo, "app", CInt(app)).Rows.Cast(Of DataRow)() _
                .GroupBy(Function(r) Db.I(r, "fk_disciplina")) _
                .ToDictionary(Function(g) g.Key, Function(g) g.Select(Function(r) New HelperDisciplinasCurriculo With {
                    .IDDisciplina = g.Key,
                    .Disciplina = Db.Str(r, "disciplina"),
                    .Ano = Db.I(r, "ano"),
                    .IDModulo = Db.I(r, "idmodulo"),
                    .NumeroModulo = Db.I(r, "numero"),
                    .Modulo = "Módulo " & Db.I(r, "numero") & If(Db.Str(r, "designacao") = "", "", " - " & Db.Str(r, "designacao"))}).ToList())
        End Function

    End Class

End Namespace
