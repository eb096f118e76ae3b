Namespace InovarServices

    ''' <summary>The switches of the schools that some of the basic-school reports ask for (rows of configinovaralunos).</summary>
    Partial Public Class ConfigInovarAlunosManager

        Public Function ObvaRio() As Boolean
            Return Tem("ObvaRio")
        End Function

        Public Function WelnoLin() As Boolean
            Return Tem("WelnoLin")
        End Function

        Public Function ColegioSaoJoaoSyvadex() As Boolean
            Return Tem("ColegioSaoJoaoSyvadex")
        End Function

    End Class

End Namespace
