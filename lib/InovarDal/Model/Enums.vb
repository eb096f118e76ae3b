' Kinds of teaching that the DAL's callers pass to the services.

Namespace InovarDal

    ''' <summary>The kind of teaching of a student's record.</summary>
    Public Enum Tipo
        EnsinoRegular = 0
    End Enum

    ''' <summary>The kinds of teaching of the courses (1 = professional courses).</summary>
    Public Enum TiposDeEnsino
        Regular = 0
        Profissional = 1
    End Enum

End Namespace
