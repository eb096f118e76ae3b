Namespace InovarServices.EnsinoBasico

    ''' <summary>How a class's absences are registered: by subject (lesson) or by school day.</summary>
    Partial Public Class DTOConfPDA
        Public Property PorDia As Boolean
        Public Property PorDisciplina As Boolean
    End Class

    Partial Public Class PDAsService

        ''' <summary>The class's absence registration: by school day (PorDia), otherwise by subject (PorDisciplina).</summary>
        Public Function GetConf_Implementation(pkTurma As Integer) As DTOConfPDA
            Dim dia = PorDia(pkTurma)
            Return New DTOConfPDA With {.PorDia = dia, .PorDisciplina = Not dia}
        End Function

    End Class

End Namespace
