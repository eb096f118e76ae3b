' Extra definitions of the identification data (DALIDENT) that the program's files name beside the
' IdentAluno record.
Namespace InovarDal.DALIDENT
    Public Partial Class IdentExtra

        ''' <summary>
        ''' Keys of the types of identity document (table z_tipoidentificacao, the values of
        ''' IdentAluno.Id_TipoDocIdent). Keys 1 to 5 are BI, Cédula Pessoal, Passaporte, Autorização de
        ''' Residência and Cartão do Cidadão; an other document comes after them.
        ''' </summary>
        Public Enum TipoDocIdent
            Outro = 6
        End Enum

    End Class
End Namespace
