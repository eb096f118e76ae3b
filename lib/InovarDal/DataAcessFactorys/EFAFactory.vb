' The classes of adult education and training (EFA).
Imports InovarDal.IdentOrmModel

Namespace InovarDal.DataAcessFactorys

    Public NotInheritable Class EFAFactory

        Private Sub New()
        End Sub

        ''' <summary>The EFA classes that run during some part of [dataInicio, dataFim].</summary>
        Public Shared Function GetTurmas(dataInicio As Date, dataFim As Date) As List(Of EFATurma)
            Dim dt = DalSql.Q(DalSql.Profissional, "SELECT id, designacao, datainicio, datafim, iddocentemediador FROM efa_turma " &
                              "WHERE (datainicio IS NULL OR datainicio <= @fim) AND (datafim IS NULL OR datafim >= @inicio) ORDER BY id",
                              "inicio", dataInicio, "fim", dataFim)
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) New EFATurma With {
                .Id = DalSql.V(Of Integer)(r, "id"),
                .Designacao = DalSql.V(Of String)(r, "designacao"),
                .DataInicio = DalSql.V(Of Date?)(r, "datainicio"),
                .DataFim = DalSql.V(Of Date?)(r, "datafim"),
                .IdDocenteMediador = DalSql.V(Of Integer)(r, "iddocentemediador")}).ToList()
        End Function

    End Class

    ''' <summary>The courses of the EFA classes.</summary>
    Public NotInheritable Class EFACursoFactory

        Private Sub New()
        End Sub

        ''' <summary>True when the class belongs to a CET course (technological specialisation).</summary>
        Public Shared Function TurmaIsCET(idTurma As Integer) As Boolean
            Return DalSql.S(DalSql.Profissional, "SELECT EXISTS (SELECT 1 FROM efa_turma t JOIN efa_curso c ON c.id = t.idcurso WHERE t.id = @turma AND c.iscet)", "turma", idTurma) = True
        End Function

    End Class

End Namespace
