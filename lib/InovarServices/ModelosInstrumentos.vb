Imports InovarServices.EnsinoBasico

Namespace InovarServices.ModelosDeInstrumentosDeAvaliacao

    ''' <summary>A teaching level as the assessment instrument models see it, with the program's level keys that belong to it.</summary>
    Partial Public Class NivelDeEnsino
        Public Property Nivel As NivelEnsino
        Public Property NiveisMisicorrespondentes As New List(Of Integer)

        Public Sub New(nivel As NivelEnsino, niveis As IEnumerable(Of NivelEnsino))
            Me.Nivel = nivel
            NiveisMisicorrespondentes = niveis.Select(Function(n) CInt(n)).Distinct().ToList()
        End Sub

        ''' <summary>The levels whose marks go from 0 to 20 (secondary education and the courses of its level); the basic levels use 1 to 5.</summary>
        Public Shared ReadOnly Property NiveisQueUsamNotasZeroVinte As List(Of NivelDeEnsino)
            Get
                Return New List(Of NivelDeEnsino) From {
                    New NivelDeEnsino(NivelEnsino.Secundario, {NivelEnsino.Secundario, NivelEnsino.Secundario_Vocacional, NivelEnsino.Secundario_EFA, NivelEnsino.Secundario_EFA_Dupla_Certificacao,
                                                              NivelEnsino.Secundario_Artistico_Especializado, NivelEnsino.EnsinoSecundarioMusical, NivelEnsino.ModalidadeEducacaoSecundaria}),
                    New NivelDeEnsino(NivelEnsino.Profissional, {NivelEnsino.Profissional, NivelEnsino.CET})}
            End Get
        End Property
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class TurmaService

        ''' <summary>The classes given of a school year (by its calendar year), by year and name; with apenasComAlunos only those with enrolled pupils.</summary>
        Public Function DaListaTurmas(pksTurma As IEnumerable(Of Integer), anoLectivo As Integer, apenasComAlunos As Boolean) As List(Of DALDTOs.DTOTurmas)
            Return Db.Q(SelectTurmas & "WHERE t.pk_turma = ANY(@t) AND t.anolectivo = @a AND (NOT @c OR EXISTS (SELECT 1 FROM matricula m WHERE m.fk_turma = t.pk_turma)) ORDER BY t.fk_ano, t.designacao",
                        "t", Db.Arr(If(pksTurma, New Integer() {})), "a", anoLectivo, "c", apenasComAlunos) _
                .Rows.Cast(Of DataRow)().Select(AddressOf ToDTO).ToList()
        End Function

    End Class

End Namespace
