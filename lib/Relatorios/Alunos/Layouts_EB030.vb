' Members of the layout of EB030 that its callers fill (the class list of the professional courses, P004).

Namespace Relatorios.Alunos

    Partial Public Class EB030

        Partial Public Class Formula
            ''' <summary>
            ''' Integer, so an unset number is 0, while every other member here is String and starts
            ''' as Nothing.
            ''' </summary>
            Public Property Num_Matric As Integer
            Public Property Nome As String
            Public Property Idade As String
            ''' <summary>
            ''' Fourteen Disc slots share the numbers 1 to 14 with Matriculado1 to Matriculado14.
            ''' Nothing in the class ties them together, so filling Disc N and Matriculado N for the
            ''' same subject is the caller's job.
            ''' </summary>
            Public Property Disc1 As String
            Public Property Disc2 As String
            Public Property Disc3 As String
            Public Property Disc4 As String
            Public Property Disc5 As String
            Public Property Disc6 As String
            Public Property Disc7 As String
            Public Property Disc8 As String
            Public Property Disc9 As String
            Public Property Disc10 As String
            Public Property Disc11 As String
            Public Property Disc12 As String
            Public Property Disc13 As String
            Public Property Disc14 As String
            ''' <summary>
            ''' String rather than Boolean, so each Matriculado slot holds whatever text the caller
            ''' sets, or Nothing.
            ''' </summary>
            Public Property Matriculado1 As String
            Public Property Matriculado2 As String
            Public Property Matriculado3 As String
            Public Property Matriculado4 As String
            Public Property Matriculado5 As String
            Public Property Matriculado6 As String
            Public Property Matriculado7 As String
            Public Property Matriculado8 As String
            Public Property Matriculado9 As String
            Public Property Matriculado10 As String
            Public Property Matriculado11 As String
            Public Property Matriculado12 As String
            Public Property Matriculado13 As String
            Public Property Matriculado14 As String
            Public Property Num_Proc As String
            ''' <summary>
            ''' A String, not a Boolean, so it holds whatever text the caller sets, or Nothing when
            ''' left unset.
            ''' </summary>
            Public Property MostraIdade As String
        End Class

    End Class

End Namespace
