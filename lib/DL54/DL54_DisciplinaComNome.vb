Namespace DL54

    Partial Public Class DL54_DisciplinaComNome
        ''' <summary>The subject's name as the report shows it.</summary>
        Public Property Nome As String

        ''' <summary>
        ''' Delegates to the six-argument constructor, which takes no name, and then sets Nome;
        ''' nomeReduzido and nomeExtenso are kept separate from it.
        ''' </summary>
        Public Sub New(idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, nome As String, nomeReduzido As String, nomeExtenso As String, idsOfertaTurnos As IEnumerable(Of Integer))
            Me.New(idDisciplina, idGrupo, idTipo, nomeReduzido, nomeExtenso, idsOfertaTurnos)
            Me.Nome = nome
        End Sub
    End Class

End Namespace
