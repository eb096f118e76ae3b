Namespace InovarServices.Angola

    ''' <summary>
    ''' The pre-school years of an Angolan class (turma.fk_ano, the key of nomeanoescolar). Angola's classes
    ''' have keys of their own (the AO reports' 69 to 80, 14 to 16); the reports give no number for these.
    ''' </summary>
    Public Enum DTurma
        PRE = 13
        J1 = 14
        J2 = 15
    End Enum

End Namespace
