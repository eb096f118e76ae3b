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

End Namespace
