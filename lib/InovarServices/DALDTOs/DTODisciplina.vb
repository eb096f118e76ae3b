Namespace InovarServices.DALDTOs

    Partial Public Class DTODisciplina

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A subject with all its fields given, in the order its callers give them: EB084 adds the "ECT"
        ''' pseudo-subject and blank filler columns this way, EB202 copies a class's subject (id, name,
        ''' abbreviation, option group, curricular offer, shift, type) for the EB013 listing.
        ''' </summary>
        Public Sub New(pkDisciplina As Integer, nome As String, abreviatura As String, nomeReduzido As String, fkGrupoOpcaoDisciplinar As Integer, fkOfertaCurricular As Integer,
                       ordem As Integer, turno As String, nomeExtenso As String, fkTipoDisciplina As Integer, cargaHoraria As Integer, codigo As String)
            Me.PK_Disciplina = pkDisciplina
            Me.Nome = nome
            Me.Abreviatura = abreviatura
            Me.NomeReduzido = nomeReduzido
            Me.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Me.FK_OfertaCurricular = fkOfertaCurricular
            Me.Ordem = ordem
            Me.Turno = turno
            Me.NomeExtenso = nomeExtenso
            Me.FK_TipoDisciplina = fkTipoDisciplina
            Me.CargaHoraria = cargaHoraria
            Me.Codigo = codigo
        End Sub

        Public Property CargaHoraria As Integer
        Public Property Codigo As String = ""
        Public Property Turno As String = ""

    End Class

End Namespace
