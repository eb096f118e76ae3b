' Names of the tables of the namespace's record classes.

Namespace InovarDal.DALPESSOAL

    Public NotInheritable Class Tables
        Public Const Pessoal As String = "Pessoal"
    End Class

End Namespace
