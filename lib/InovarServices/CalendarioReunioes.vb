Imports InovarMais.Core.Shared

Namespace InovarServices.DALDTOs

    ''' <summary>
    ''' A scheduled class-council meeting of an evaluation moment (table calendarioreunioes), of a
    ''' regular class or (Regular False) of a professional one. TurmaAplicacao keys the class across
    ''' both: "R12" or "P12".
    ''' </summary>
    Partial Public Class DTOCalendarioDeReunioes
        Public Property IDCalendario As Integer
        Public Property IDMomento As Integer
        Public Property IDTurma As Integer
        Public Property Regular As Boolean = True
        Public Property TurmaAplicacao As String = ""
        Public Property Data As Date
        Public Property HoraInicio As String = ""
        Public Property HoraTermo As String = ""
        Public Property IDSala As Integer
        Public Property IDProfessorPresidente As Integer
        Public Property IDProfessorSecretario As Integer
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    ''' <summary>The calendar of the class-council meetings of the evaluation moments.</summary>
    Partial Public Class CalendarioReunioesService

        Private ReadOnly _temProfissional As Boolean

        ''' <summary>temProfissional: the school has the professional courses, whose classes' meetings are listed too.</summary>
        Public Sub New(temProfissional As Boolean)
            _temProfissional = temProfissional
        End Sub

        ''' <summary>The meetings scheduled for an evaluation moment, by date and start time.</summary>
        Public Function GetListTurmasComCalendario(idMomento As Integer) As List(Of DALDTOs.DTOCalendarioDeReunioes)
            Return Db.Q("SELECT pk_calendarioreunioes, coalesce(fk_momento, 0) AS fk_momento, fk_turma, coalesce(aplicacao, 2) AS aplicacao, data, coalesce(horainicio, '') AS horainicio, " &
                        "coalesce(horatermo, '') AS horatermo, coalesce(fk_sala, 0) AS fk_sala, coalesce(fk_professorpresidente, 0) AS fk_professorpresidente, " &
                        "coalesce(fk_professorsecretario, 0) AS fk_professorsecretario FROM calendarioreunioes " &
                        "WHERE fk_momento = @m AND (@p OR coalesce(aplicacao, 2) <> @ap) ORDER BY data, horainicio", "m", idMomento, "p", _temProfissional, "ap", CInt(AppItem.Profissional)) _
                .Rows.Cast(Of DataRow)().Select(Function(r)
                                                     Dim regular = Db.I(r, "aplicacao") <> CInt(AppItem.Profissional)
                                                     Return New DALDTOs.DTOCalendarioDeReunioes With {
                                                         .IDCalendario = Db.I(r, "pk_calendarioreunioes"),
                                                         .IDMomento = Db.I(r, "fk_momento"),
                                                         .IDTurma = Db.I(r, "fk_turma"),
                                                         .Regular = regular,
                                                         .TurmaAplicacao = If(regular, "R", "P") & Db.I(r, "fk_turma"),
                                                         .Data = Db.D(r, "data"),
                                                         .HoraInicio = Db.Str(r, "horainicio"),
                                                         .HoraTermo = Db.Str(r, "horatermo"),
                                                         .IDSala = Db.I(r, "fk_sala"),
                                                         .IDProfessorPresidente = Db.I(r, "fk_professorpresidente"),
                                                         .IDProfessorSecretario = Db.I(r, "fk_professorsecretario")}
                                                 End Function).ToList()
        End Function

        ''' <summary>The teachers of the regular teaching (key, name).</summary>
        Public Function GetDicIDProfessorNomeRegular() As Dictionary(Of Integer, String)
            Return Db.Q("SELECT pk_professor, coalesce(nome, '') AS nome FROM professor").Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_professor"), Function(r) Db.Str(r, "nome"))
        End Function

        ''' <summary>The teachers who teach professional classes (key, name); none when the school has no professional courses.</summary>
        Public Function GetDicIDProfessorNomeProfissional() As Dictionary(Of Integer, String)
            If Not _temProfissional Then Return New Dictionary(Of Integer, String)
            Return Db.Q("SELECT p.pk_professor, coalesce(p.nome, '') AS nome FROM professor p WHERE EXISTS (SELECT 1 FROM calendarioreunioes c WHERE c.aplicacao = @ap " &
                        "AND p.pk_professor IN (c.fk_professorpresidente, c.fk_professorsecretario)) OR EXISTS (SELECT 1 FROM profissional.turma t WHERE p.pk_professor IN " &
                        "(t.fk_professordirectorturma, t.fk_professordirectorcurso))", "ap", CInt(AppItem.Profissional)) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_professor"), Function(r) Db.Str(r, "nome"))
        End Function

    End Class

    ''' <summary>The classes that the meetings are scheduled for, keyed as the calendar keys them ("R12", "P12").</summary>
    Partial Public Class EscalonarReunioesService

        Private Shared Function Turmas(anoLectivo As Integer) As DataTable
            Return Db.Q("SELECT 'R' || t.pk_turma AS chave, trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS nome, " &
                        "coalesce(t.fk_ano, 0) AS fk_ano, coalesce(nullif(ea.codigo, ''), ea.nome, '') AS escola " &
                        "FROM turma t LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano LEFT JOIN escolaagrupamento ea ON ea.pk_escolaagrupamento = t.fk_escolaagrupamento " &
                        "WHERE t.anolectivo = @a " &
                        "UNION ALL SELECT 'P' || t.pk_turma, coalesce(t.designacao, ''), coalesce(t.fk_ano, 0), coalesce((SELECT nullif(e.nomeimpressao, '') FROM profissional.escola e ORDER BY e.pk_escola LIMIT 1), '') " &
                        "FROM profissional.turma t WHERE t.anolectivo = @a", "a", anoLectivo)
        End Function

        ''' <summary>The school (its code, else name) of each class of the school year.</summary>
        Public Function GetDicIDTurmaSiglaEscola(anoLectivo As Integer) As Dictionary(Of String, String)
            Return Turmas(anoLectivo).Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.Str(r, "chave"), Function(r) Db.Str(r, "escola"))
        End Function

        ''' <summary>The name of each class of the school year ("5.º A").</summary>
        Public Function GetDicIDTurmaNome(anoLectivo As Integer) As Dictionary(Of String, String)
            Return Turmas(anoLectivo).Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.Str(r, "chave"), Function(r) Db.Str(r, "nome"))
        End Function

        ''' <summary>The school year (grade) of each class of the school year.</summary>
        Public Function GetDicAnoTurmas(anoLectivo As Integer) As Dictionary(Of String, Integer)
            Return Turmas(anoLectivo).Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.Str(r, "chave"), Function(r) Db.I(r, "fk_ano"))
        End Function

    End Class

    ''' <summary>Classes joined to another for their meetings (table turmasagrupadas).</summary>
    Partial Public Class RestricoesTurmasAgrupadasService

        ''' <summary>A class joined to another.</summary>
        Partial Public Class TurmaAgregada
            Public Property IDTurma As Integer
            ''' <summary>The class's name ("5.º A").</summary>
            Public Property Turma As String = ""
        End Class

        ''' <summary>The classes joined to the class given in a school year, in the group of classes given (regular teaching, or the others).</summary>
        Public Shared Function GetAgregadasAMim(idTurma As Integer, grupo As AppItem, anoLectivo As Integer) As List(Of TurmaAgregada)
            Dim ts As New TurmaService
            Return Db.Ints("SELECT fk_turma FROM turmasagrupadas WHERE fk_turmaprincipal = @t AND grupo = @g AND anolectivo = @a ORDER BY fk_turma",
                           "t", idTurma, "g", CInt(grupo), "a", anoLectivo) _
                .Select(Function(t) New TurmaAgregada With {
                    .IDTurma = t,
                    .Turma = If(grupo = AppItem.GrupoDocenciaRegular, ts.DaNomeTurmaComAno(t, False), CStr(If(Db.S("SELECT designacao FROM profissional.turma WHERE pk_turma = @t", "t", t), "")))}).ToList()
        End Function

    End Class

End Namespace
