Namespace InovarServices.DALDTOs

    Partial Public Class DTODisciplina

        Public Sub New()
        End Sub

        ''' <summary>A subject with all its fields given (EB084 adds the "ECT" pseudo-subject and blank filler columns this way).</summary>
        Public Sub New(pkDisciplina As Integer, nome As String, nomeReduzido As String, abreviatura As String, fkOfertaCurricular As Integer, fkTipoDisciplina As Integer,
                       fkGrupoOpcaoDisciplinar As Integer, ordem As Integer, nomeExtenso As String, fkMatrizModuloVocacional As Integer, cargaHoraria As Integer, codigo As String)
            Me.PK_Disciplina = pkDisciplina
            Me.Nome = nome
            Me.NomeReduzido = nomeReduzido
            Me.Abreviatura = abreviatura
            Me.FK_OfertaCurricular = fkOfertaCurricular
            Me.FK_TipoDisciplina = fkTipoDisciplina
            Me.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Me.Ordem = ordem
            Me.NomeExtenso = nomeExtenso
            Me.FK_MatrizModuloVocacional = fkMatrizModuloVocacional
            Me.CargaHoraria = cargaHoraria
            Me.Codigo = codigo
        End Sub

        Public Property CargaHoraria As Integer
        Public Property Codigo As String = ""

    End Class

End Namespace
