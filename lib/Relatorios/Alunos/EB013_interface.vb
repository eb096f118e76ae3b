' Layout family Relatorios.Alunos.EB013_interface: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB013_interface

    ''' <summary>
    ''' Nivel and Percentagem declare no members.
    ''' </summary>
    Public Class Nivel
    End Class

    Public Class Percentagem
    End Class

End Namespace

Namespace Relatorios.Alunos.EB013_interface.Formula

    ''' <summary>
    ''' Sixteen Object slots, Disc1 to Disc16, with no list or index. A caller with fewer values
    ''' leaves the remaining slots as Nothing, and a seventeenth value has no slot.
    ''' </summary>
    Public Class Nota

        Public Property Disc1 As Object
        Public Property Disc2 As Object
        Public Property Disc3 As Object
        Public Property Disc4 As Object
        Public Property Disc5 As Object
        Public Property Disc6 As Object
        Public Property Disc7 As Object
        Public Property Disc8 As Object
        Public Property Disc9 As Object
        Public Property Disc10 As Object
        Public Property Disc11 As Object
        Public Property Disc12 As Object
        Public Property Disc13 As Object
        Public Property Disc14 As Object
        Public Property Disc15 As Object
        Public Property Disc16 As Object
    End Class

End Namespace
