Namespace InovarServices.Angola

    ''' <summary>
    ''' The pre-school years of a class (turma.fk_ano, the key of nomeanoescolar): the pre-school keys 1 to 3,
    ''' as EB060b reads them; Angola's classes use the keys above them (the AO reports' 14 to 16, 69 to 80).
    ''' </summary>
    Public Enum DTurma
        PRE = 1
        J1 = 2
        J2 = 3
    End Enum

End Namespace
