Namespace InovarServices

    ''' <summary>Levels of teaching as the professional-course buttons name them; each value is the key of its level in NivelEnsino (table nivelensino).</summary>
    Public Enum ENIVELENSINO
        Profissional = 6
    End Enum

End Namespace
