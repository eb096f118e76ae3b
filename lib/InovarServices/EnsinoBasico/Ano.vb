Namespace InovarServices.EnsinoBasico

    ''' <summary>
    ''' School years of a class or enrolment (coalesce(matricula.fk_anonaturma, turma.fk_ano), the key of
    ''' nomeanoescolar), as in the program's year numbering (DW.LevelEnum: 9 for the 9th year, 21 to 23 for
    ''' the CEF courses, 31 to 33 for the vocational years); the 9th-year and pre-vocational years follow them.
    ''' </summary>
    Public Enum Ano
        _9Ano = 9
        CEF1 = 21
        CEF3 = 23
        Vocacional1No = 31
        Vocacional2No = 32
        Vocacional3No = 33
        Vocacional9o = 34
        PreVocacional1No = 35
        PreVocacional2No = 36
    End Enum

End Namespace
