Imports InovarServices.DALDTOs

Namespace InovarProfissionalDAL.DAL

    Partial Public Class CursoService

        ''' <summary>A subject (table disciplina) with its name, short name and kind.</summary>
        Public Function GetInfoDisciplina(idDisciplina As Integer) As DTODisciplina
            ' When no subject has the key, the caller gets this DTO unfilled rather than Nothing,
            ' so an unknown key and an empty subject look alike to the caller.
            Dim dto As New DTODisciplina
            ' Nome and nomeextenso each fall back to the other and then to an empty string, so a
            ' subject with only one name still fills both; the other columns fall back to empty or
            ' 0.
            Dim dt = InovarServices.Db.Q("SELECT pk_disciplina, coalesce(nome, nomeextenso, '') AS nome, coalesce(nomeextenso, nome, '') AS nomeextenso, coalesce(nomereduzido, '') AS nomereduzido, " &
                                         "coalesce(fk_tipodisciplina, 0) AS fk_tipodisciplina FROM disciplina WHERE pk_disciplina = @d", "d", idDisciplina)
            If dt.Rows.Count = 0 Then Return dto
            Dim r = dt.Rows(0)
            dto.PK_Disciplina = InovarServices.Db.I(r, "pk_disciplina")
            dto.Nome = InovarServices.Db.Str(r, "nome")
            ' _NomeDisciplina copies Nome after its fallback, so it holds nomeextenso when nome is
            ' null.
            dto._NomeDisciplina = dto.Nome
            dto.NomeExtenso = InovarServices.Db.Str(r, "nomeextenso")
            dto.NomeReduzido = InovarServices.Db.Str(r, "nomereduzido")
            dto.FK_TipoDisciplina = InovarServices.Db.I(r, "fk_tipodisciplina")
            Return dto
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    Partial Public Class DTODisciplina
        ''' <summary>The name of the subject as the course lists it.</summary>
        Public Property _NomeDisciplina As String = ""
    End Class

End Namespace
