' Layout family Relatorios.Alunos.EB199_AtaReuniaoComEE: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB199_AtaReuniaoComEE

    Public Class Info

        Public Property Ano As Object
        Public Property CargoDireccao As String
        Public Property DiaDoMes As Object
        Public Property DiretorTurma As Object
        Public Property HoraActa As Object
        Public Property Mes As Object
    End Class

End Namespace
