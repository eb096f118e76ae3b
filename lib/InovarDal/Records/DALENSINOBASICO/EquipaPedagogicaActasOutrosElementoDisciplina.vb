' The subject (or post) of one of the other elements of a pedagogical team's meeting, read from its row.
Namespace InovarDal.DALENSINOBASICO

    Partial Public Class EquipaPedagogicaActasOutrosElemento

        ''' <summary>The element's subject or post (column disciplina); "" when none.</summary>
        Public ReadOnly Property Disciplina As String
            Get
                Dim o = DalSql.S(Schema.Provider, "SELECT disciplina FROM equipapedagogicaactasoutroselementos WHERE pk_equipapedagogicaactasoutroselementos = @p",
                                 "p", Pk_EquipaPedagogicaActasOutrosElementos)
                Return If(o Is Nothing, "", CStr(o))
            End Get
        End Property

    End Class

End Namespace
