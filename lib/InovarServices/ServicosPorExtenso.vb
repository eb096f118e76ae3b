Namespace InovarServices.GLOBAL_

    Partial Public Class UtilService

        ''' <summary>The kinds of identification document (key, name) as printed on certificates and diplomas.</summary>
        Public Function DaTiposIdentificacaoParaImpressao() As Dictionary(Of Integer, String)
            Return Db.Q("SELECT pk_z_tipoidentificacao, coalesce(nullif(designacao, ''), abreviatura, '') AS designacao FROM z_tipoidentificacao") _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_z_tipoidentificacao"), Function(r) Db.Str(r, "designacao"))
        End Function

        ''' <summary>A grade in Portuguese words, to one decimal place: 3.7 gives "três vírgula sete", 4 gives "quatro".</summary>
        Public Function DaNotaPorExtenso(nota As Double) As String
            Dim arred = Math.Round(nota, 1, MidpointRounding.AwayFromZero)
            Dim inteira = CInt(Math.Truncate(arred))
            Dim decima = CInt(Math.Round((arred - inteira) * 10))
            Dim txt = If(inteira = 0, "zero", PorExtenso2(inteira).ToLower())
            If decima <> 0 Then txt &= " vírgula " & PorExtenso2(decima).ToLower()
            Return txt
        End Function

        ''' <summary>The school years (grades) given (records of nomeanoescolar), by key; the keys with no record are left out.</summary>
        Public Function DaListaNomeAnoEscolar(pksAno As List(Of Integer)) As Dictionary(Of Integer, InovarDal.DALIDENT.NomeAnoEscolar)
            Dim existentes = Db.Ints("SELECT pk_nomeanoescolar FROM nomeanoescolar WHERE pk_nomeanoescolar = ANY(@a) ORDER BY pk_nomeanoescolar", "a", Db.Arr(pksAno))
            Return existentes.ToDictionary(Function(pk) pk, Function(pk) New InovarDal.DALIDENT.NomeAnoEscolar(pk))
        End Function

        ''' <summary>The days of the week of a date from Monday to Saturday, and Sunday when comDomingo.</summary>
        Public Function DaDatasSemana(data As Date, comDomingo As Boolean) As List(Of Date)
            Dim segunda = data.Date.AddDays(-((CInt(data.DayOfWeek) + 6) Mod 7))
            Return Enumerable.Range(0, If(comDomingo, 7, 6)).Select(Function(i) segunda.AddDays(i)).ToList()
        End Function

        ''' <summary>The SQL condition "column BETWEEN start AND end" for a date column, the end taking the whole of its day.</summary>
        Public Function SQLIsBetween(coluna As String, dataInicio As Date, dataTermo As Date) As String
            Return String.Format("{0} BETWEEN '{1}' AND '{2}'", coluna, dataInicio.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture),
                                 dataTermo.Date.AddDays(1).AddSeconds(-1).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture))
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class CurriculosServiceNovoLayout

        ''' <summary>The name of a course (curso); "" when there is none.</summary>
        Public Function GetNomeCurso(pkCurso As Integer) As String
            Dim o = Db.S("SELECT nome FROM curso WHERE pk_curso = @c", "c", pkCurso)
            Return If(o Is Nothing, "", CStr(o))
        End Function

    End Class

    Partial Public Class MatriculaService

        ''' <summary>The latest school year in which a pupil was enrolled in one of the school years (grades) given; 0 when never.</summary>
        Public Function GetUltimoAnoLectivoMatriculadoPorAnos(pkAluno As Integer, anos As List(Of Integer)) As Integer
            Return Db.Int("SELECT max(t.anolectivo) FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = @a AND coalesce(m.fk_anonaturma, t.fk_ano) = ANY(@n)",
                          "a", pkAluno, "n", Db.Arr(anos))
        End Function

        ''' <summary>The pupil of an enrolment; 0 when there is none.</summary>
        Public Function DaIDAlunoDaMatricula(pkMatricula As Integer) As Integer
            Return Db.Int("SELECT fk_aluno FROM matricula WHERE pk_matricula = @m", "m", pkMatricula)
        End Function

    End Class

    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>True when the teacher is the class director of the class.</summary>
        Public Function VerificaDirectorTumaDaTurma(idTurma As Integer, idProfessor As Integer) As Boolean
            Return idProfessor <> 0 AndAlso Db.Int("SELECT count(*) FROM turma WHERE pk_turma = @t AND fk_professordirectorturma = @p", "t", idTurma, "p", idProfessor) > 0
        End Function

    End Class

End Namespace
