Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    Partial Public Class MatriculaService

        ''' <summary>The number of an enrolment in its class (numeroordemturma), read from the database of the application; 0 when unknown.</summary>
        Public Shared Function GetNumeroOrdem(aplicacao As AppItem, idMatricula As Integer, idTurma As Integer) As Integer
            ' Professional applications read the number from the separate database reached through
            ' DbProfissional, and the rest read it through Db.
            If DadosExtraTurmaFactory.EProfissional(aplicacao) Then
                ' This query matches the enrolment by key alone and ignores idTurma, so the class
                ' filter applies only to the other branch.
                Return InovarProfissionalDAL.DAL.DbProfissional.PInt("SELECT coalesce(numeroordemturma, 0) FROM matricula WHERE pk_matricula = @m", "m", idMatricula)
            End If
            ' An idTurma of 0 turns the class filter off. A nonzero idTurma that differs from the
            ' enrolment's class matches no row. A null numeroordemturma becomes 0.
            Return Db.Int("SELECT coalesce(numeroordemturma, 0) FROM matricula WHERE pk_matricula = @m AND (@t = 0 OR fk_turma = @t)", "m", idMatricula, "t", idTurma)
        End Function

        ''' <summary>The guardian named in an enrolment, read from the database of the application.</summary>
        Public Function DaDadosEncarregadoEducacaoPelaMatricula(pkMatricula As Integer, aplicacao As AppItem) As DTOEncEducacao
            If Not DadosExtraTurmaFactory.EProfissional(aplicacao) Then Return DaDadosEncarregadoEducacaoPelaMatricula(pkMatricula)
            Dim dto As New DTOEncEducacao
            ' The LEFT JOIN keeps enrolments with no linked guardian. The name then falls back to
            ' the free text in matricula.encarregadoeducacao, and the other fields become "".
            Dim dt = InovarProfissionalDAL.DAL.DbProfissional.PQ("SELECT e.pk_encarregadoeducacao, coalesce(e.nome, m.encarregadoeducacao, '') AS nome, coalesce(e.morada, '') AS morada, " &
                                                       "coalesce(e.telefone, '') AS telefone, coalesce(e.email, '') AS email FROM matricula m " &
                                                       "LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao WHERE m.pk_matricula = @m", "m", pkMatricula)
            ' An unknown enrolment yields an empty DTO, not Nothing.
            If dt.Rows.Count = 0 Then Return dto
            Dim r = dt.Rows(0)
            dto.PK_EncarregadoEducacao = Db.I(r, "pk_encarregadoeducacao")
            dto.Nome = Db.Str(r, "nome")
            dto.Residencia = Db.Str(r, "morada")
            dto.Telefone = Db.Str(r, "telefone")
            dto.Email = Db.Str(r, "email")
            Return dto
        End Function

    End Class

End Namespace
