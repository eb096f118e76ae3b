Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>
        ''' The students of a class whose enrolment stood on the date given: enrolled by then and,
        ''' when the enrolment is no longer active, whose situation changed only after that date.
        ''' </summary>
        Public Function DaListaAlunosTurma(pkTurma As Integer, data As Date) As List(Of DTOAlunoDaTurmaEDisciplina)
            Return Db.Q(SelectAlunos & "AND (m.datamatricula IS NULL OR m.datamatricula::date <= @d) " &
                        "AND (coalesce(m.fk_situacaodamatricula, 1) IN (1, 4, 6, 8) OR m.datasituacaodamatricula IS NULL OR m.datasituacaodamatricula::date > @d) " &
                        "ORDER BY m.numeroordemturma, a.nome", "t", pkTurma, "d", data.Date).Rows.Cast(Of DataRow)().Select(AddressOf ToDTOAluno).ToList()
        End Function

        ''' <summary>True when the class belongs to an education and training course (CEF level).</summary>
        Public Function VerificaTurmaCEF(pkTurma As Integer) As Boolean
            Return Db.Int("SELECT coalesce(t.fk_nivelensino, n.fk_nivelensino, 0) FROM turma t LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano WHERE t.pk_turma = @t", "t", pkTurma) = CInt(NivelEnsino.CEF)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Impressao

    Partial Public Class Helper

        ''' <summary>A time given by hours and minutes in Portuguese words: (14, 30) gives "catorze horas e trinta minutos".</summary>
        Public Shared Function GetHoraEMinutosPorExtenso(hora As Integer, minutos As Integer) As String
            Return GetHoraEMinutosPorExtenso(hora.ToString("00") & ":" & minutos.ToString("00"))
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    Partial Public Class DTOEscolasAgrup
        ''' <summary>The school of the grouping (escolaagrupamento).</summary>
        Public Property PK_EscolaAgrupamento As Integer
        Public Property NomeEscola As String = ""
    End Class

End Namespace
