' Layout family Relatorios.Alunos.EB013_interface: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB013_interface

    Public Class Nivel
    End Class

    Public Class Percentagem
    End Class

End Namespace

Namespace Relatorios.Alunos.EB013_interface.Formula

    Public Class Nota
    End Class

End Namespace
