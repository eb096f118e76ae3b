' Layout family Relatorios.Alunos.S23a: the further fields its callers fill (conclusion, transfer, observations, FCT, subjects).

Namespace Relatorios.Alunos.S23a

    Partial Public Class Formula
        ''' <summary>
        ''' These members join the Formula declared in S23a.vb, so a property name here must not
        ''' repeat one there or the class will not compile.
        ''' </summary>
        Public Property Conclusao_acesso As String
        Public Property Conclusao_cfc As String
        Public Property Conclusao_mcd As String
        Public Property Conclusao_pat As String
        Public Property Observacoes_OcorrenciasDiversas As String
        Public Property Transferencia_Escola As String
        Public Property Transferencia_Data As String
        ''' <summary>
        ''' The FCT hours and classifications are plain strings, one property each for the suffixes
        ''' 10, 11 and 12, so no numeric check happens here.
        ''' </summary>
        Public Property FCTNumHoras10 As String
        Public Property FCTNumHoras11 As String
        Public Property FCTNumHoras12 As String
        Public Property FCTClassFinal10 As String
        Public Property FCTClassFinal11 As String
        Public Property FCTClassFinal12 As String
        Public Property FCTCFD As String
        ''' <summary>
        ''' Left Nothing until assigned; Disciplina resolves to the nested Formula.Disciplina type.
        ''' </summary>
        Public Property Disciplinas As List(Of Disciplina)
    End Class

End Namespace
