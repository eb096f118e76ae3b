Namespace InovarServices.GLOBAL_

    Partial Public Class UtilService

        ''' <summary>The weekday numbered 1 (Sunday) to 7 (Saturday) in Portuguese ("Segunda-feira"); empty outside that range.</summary>
        Public Function DaDiaSemanaTexto(diaSemana As Integer) As String
            If diaSemana < 1 OrElse diaSemana > 7 Then Return ""
            Dim nome = New Globalization.CultureInfo("pt-PT").DateTimeFormat.GetDayName(CType(diaSemana - 1, DayOfWeek))
            Return Char.ToUpper(nome(0)) & nome.Substring(1)
        End Function

        ''' <summary>As DaDiaSemanaTexto, its first three letters ("Seg").</summary>
        Public Function DaDiaSemanaTextoAbreviado(diaSemana As Integer) As String
            Dim nome = DaDiaSemanaTexto(diaSemana)
            Return If(nome.Length > 3, nome.Substring(0, 3), nome)
        End Function

    End Class

End Namespace
