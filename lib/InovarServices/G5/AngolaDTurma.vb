Namespace InovarServices.Angola

    ''' <summary>
    ''' The pre-school years of a class (turma.fk_ano, the key of nomeanoescolar), as the keys of the
    ''' program's year numbering (DW.LevelEnum: 13 to 15 for pre-school).
    ''' </summary>
    Public Enum DTurma
        PRE = 13
        J1 = 14
        J2 = 15
    End Enum

End Namespace
