Imports System.Runtime.CompilerServices
Imports DW

Namespace InovarServices.EnsinoBasico

    ''' <summary>The warehouse's look-ups on the curricula service.</summary>
    Public Module CurriculosExtensions

        ''' <summary>The school year (grade) of the key given, with its name for classes (nomeanoescolar); Nothing when there is none.</summary>
        <Extension>
        Public Function DaNomeAnoEscolarByIDAno(s As CurriculosServiceNovoLayout, idAno As Integer) As DW.Ano
            Dim dt = DW.DwSql.Q("SELECT pk_nomeanoescolar, coalesce(nullif(nomeextensoparaturma, ''), designacao, '') AS nome FROM nomeanoescolar WHERE pk_nomeanoescolar = @a", "a", idAno)
            If dt.Rows.Count = 0 Then Return Nothing
            Return New DW.Ano With {.ID = DW.DwSql.Int(dt.Rows(0), "pk_nomeanoescolar"), .Nome = DW.DwSql.Str(dt.Rows(0), "nome")}
        End Function

    End Module

End Namespace
