Namespace InovarServices.EnsinoArtistico

    ''' <summary>The artistic teaching (music, dance): the grade (grau) of the pupils.</summary>
    Partial Public Class ArtisticoServiceNew

        ''' <summary>The artistic grade of an enrolment: the highest grau of its subject lines (linhamatricula); 0 when none.</summary>
        Public Shared Function GetGrauPeloIdMatricula(pkMatricula As Integer) As Integer
            Return Db.Int("SELECT max(grau) FROM linhamatricula WHERE fk_matricula = @m AND grau IS NOT NULL", "m", pkMatricula)
        End Function

    End Class

End Namespace
