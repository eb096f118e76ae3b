Namespace InovarServices

    ''' <summary>The classes of the artistic teaching courses (music, dance, ...).</summary>
    Partial Public Class CursoArtisticoHelper

        ''' <summary>True when the class's course is one of the artistic courses (cursoareaeducacaoformacaoartistico, by internal code).</summary>
        Public Shared Function TurmaIsArtistico(idTurma As Integer) As Boolean
            Return Db.Int("SELECT count(*)::int FROM turma t JOIN curso c ON c.pk_curso = t.fk_curso " &
                          "JOIN cursoareaeducacaoformacaoartistico a ON trim(a.codigointerno) = c.codigo_interno::text WHERE t.pk_turma = @t", "t", idTurma) > 0
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoArtistico

    Partial Public Class ArtisticoServiceNew

        ''' <summary>The artistic grade of a school year: the 1st grade is the 5th year ... the 8th grade the 12th year; 0 for the other years.</summary>
        Public Shared Function GetGrauPeloIdAno(idAno As Integer) As Integer
            Dim ano = Db.Int("SELECT coalesce(substring(designacao FROM '^[0-9]+')::int, 0) FROM nomeanoescolar WHERE pk_nomeanoescolar = @a", "a", idAno)
            Return If(ano >= 5 AndAlso ano <= 12, ano - 4, 0)
        End Function

    End Class

End Namespace
