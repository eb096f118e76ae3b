' Layout family Relatorios.Common.SubHorario: the report view and the data types its callers fill.

Namespace Relatorios.Common.SubHorario

    Public Class Dados
    End Class

    Public Class DiaHorario

        Public Property Disciplina_2feira As Object
        Public Property Disciplina_3feira As Object
        Public Property Disciplina_4feira As Object
        Public Property Disciplina_5feira As Object
        Public Property Disciplina_6feira As Object
        Public Property Disciplina_Sabado As Object
        Public Property Horas As Object
    End Class

    Public Enum Tipo
        C1
        TipoCom2DiasFimDeSemana
        TipoNormal
    End Enum

End Namespace
