' Layout family Relatorios.Alunos.Subreport_DL542018: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.Subreport_DL542018

    Public Class Dados

        Public Property Medidas As Object
        Public Property Nome As Object
        Public Property Numero As Object
    End Class

    Public Class Formula

        Public Property Dados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.Subreport_DL542018.Dados)
    End Class

End Namespace
