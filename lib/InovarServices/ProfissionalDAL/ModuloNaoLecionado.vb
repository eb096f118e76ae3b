Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DALDTOs

    Partial Public Class DTOListaAlunosDirectorTurma
        Public Property Idade As Integer

        Public Sub New()
        End Sub

        Public Sub New(numOrdem As Integer, fkAluno As Integer, nomeAluno As String, idade As Integer, processo As Integer, idMatricula As Integer)
            Me.NumOrdem = numOrdem
            FK_Aluno = fkAluno
            Me.NomeAluno = nomeAluno
            Me.Idade = idade
            Me.Processo = processo
            IDMatricula = idMatricula
        End Sub
    End Class

End Namespace

Namespace InovarProfissionalDAL.DAL

    ''' <summary>Modules that a teacher of a class marked as not taught (table modulonaolecionado).</summary>
    Partial Public Class ModuloNaoLecionadoService

        ''' <summary>For each module given, whether the teacher (of the class's shift, any shift when 0) marked it as not taught.</summary>
        Public Function VerificaModuloNaoLecionadoProfessor(modulos As List(Of Integer), idProfessor As Integer, idTurma As Integer, idOfertaTurno As Integer) As Dictionary(Of Integer, Boolean)
            Dim marcados = PInts("SELECT DISTINCT fk_modulocurricular FROM modulonaolecionado WHERE fk_professor = @p AND fk_turma = @t AND (@o = 0 OR fk_ofertaturno = @o) AND fk_modulocurricular = ANY(@m)",
                                 "p", idProfessor, "t", idTurma, "o", idOfertaTurno, "m", PArr(modulos))
            Dim res As New Dictionary(Of Integer, Boolean)
            For Each m In If(modulos, New List(Of Integer)).Distinct()
                res(m) = marcados.Contains(m)
            Next
            Return res
        End Function

    End Class

End Namespace
