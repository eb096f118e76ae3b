Namespace InovarServices

    ''' <summary>The non-teaching activities and posts (cargos) of the teachers.</summary>
    Partial Public Class AtividadesNaoLetivasService

        ''' <summary>
        ''' The teachers (key, name) with a non-teaching activity or post in the school year: those given one for the
        ''' year (professoractividadenaolectiva) and those whose timetable holds one (as the EB196 list reads them).
        ''' </summary>
        Public Shared Function DaDocentesComActividadesCargos(anoLectivo As Integer) As Dictionary(Of Integer, String)
            Return Db.Q("SELECT DISTINCT p.pk_professor, coalesce(p.nome, '') AS nome FROM professor p WHERE p.pk_professor IN " &
                        "(SELECT fk_professor FROM professoractividadenaolectiva WHERE anolectivo = @a " &
                        "UNION SELECT fk_professor FROM horario WHERE fk_actividadenaolectiva IS NOT NULL AND fk_professor IS NOT NULL)", "a", anoLectivo) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_professor"), Function(r) Db.Str(r, "nome"))
        End Function

    End Class

End Namespace
