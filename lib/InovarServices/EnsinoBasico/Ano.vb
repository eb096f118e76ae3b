Namespace InovarServices.EnsinoBasico

    ''' <summary>
    ''' School years of a class or enrolment (coalesce(matricula.fk_anonaturma, turma.fk_ano), the key of
    ''' nomeanoescolar), as in the program's year numbering (DW.LevelEnum): the year n is the key n + 4 (13 for
    ''' the 9th year), the vocational years lie in 18 to 23 and the CEF courses in 42 to 45.
    ''' </summary>
    Public Enum Ano
        _9Ano = 13
        CEF1 = 42
        CEF3 = 44
        Vocacional1No = 18
        Vocacional2No = 19
        Vocacional3No = 20
        Vocacional9o = 21
        PreVocacional1No = 22
        PreVocacional2No = 23
    End Enum

End Namespace
