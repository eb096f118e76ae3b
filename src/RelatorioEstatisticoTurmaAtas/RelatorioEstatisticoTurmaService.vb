' Keeps saved snapshots of a class's statistical report, each holding the report result serialized
' as JSON along with the school year, app, class and moment it belongs to, plus a title and a
' timestamp. Callers use GetExistentes to list the snapshots for one class and moment, pick one
' and load its full result with GetDadosById. Save creates a new snapshot and returns the same
' summary shape that the list uses, and Delete removes a snapshot by id.
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico
Imports Newtonsoft.Json
Imports ServiceStack.OrmLite

Namespace RelatorioEstatisticoTurmaAtas

    Public Class RelatorioEstatisticoItem
        Public Property Id As Integer
        Public Property Data As Date
        Public Property Title As String

        Public ReadOnly Property DisplayName As String
            Get
                Return $"{Title} ({Data.To_ddmmyyyyhhmmss()})"
            End Get
        End Property

    End Class

    Public Class RelatorioEstatisticoTurmaService
        Public Shared Function GetExistentes(anoLetivo As Integer, app As AppItem, idTurma As Integer, idMomento As Integer) As List(Of RelatorioEstatisticoItem)
            Using cn = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Only Id, Data and Title are selected, so the possibly large Dados JSON is not
                ' read when listing. Rows map onto RelatorioEstatisticoItem by column name, and
                ' the newest snapshot comes first.
                Return cn.SqlList(Of RelatorioEstatisticoItem)(cn.CreateExpression(Of IdentOrmModel.RelatorioEstatisticoTurma)() _
                    .Select(Function(x) New With {x.Id, x.Data, x.Title}) _
                    .Where(Function(x) x.AnoLetivo = anoLetivo AndAlso x.App = app AndAlso x.IdTurma = idTurma AndAlso x.IdMomento = idMomento) _
                    .OrderByDescending(Function(x) x.Data) _
                    .ToSelectStatement())

            End Using
        End Function

        Public Shared Function GetDadosById(id As Integer) As RelatorioEstatisticoResult
            Dim dadosJson = IdentDataConnection.GetScalar(Of IdentOrmModel.RelatorioEstatisticoTurma, String)(Function(x) x.Dados, Function(w) w.Id = id)

            ' A null or blank Dados value returns Nothing instead of passing an empty string to
            ' the JSON deserializer.
            If String.IsNullOrWhiteSpace(dadosJson) Then Return Nothing
            Return JsonConvert.DeserializeObject(Of RelatorioEstatisticoResult)(dadosJson)
        End Function

        Public Shared Function Save(anoLetivo As Integer, app As AppItem, idTurma As Integer, idMomento As Integer, title As String, dados As RelatorioEstatisticoResult, user As String, ip As String) As InovarServices.ValidationResult(Of RelatorioEstatisticoItem)
            ' Data is taken from Date.Now once here and reused in the returned item, so the
            ' caller's new list entry shows the same timestamp as the stored row.
            Dim dadosGuardarBase = New IdentOrmModel.RelatorioEstatisticoTurma() With {
                .AnoLetivo = anoLetivo,
                .App = app,
                .Data = Date.Now,
                .IdMomento = idMomento,
                .IdTurma = idTurma,
                .Title = title,
                .Dados = JsonConvert.SerializeObject(dados)
            }
            Try
                Dim newReg = IdentDataConnection.Save(dadosGuardarBase, InovarServices.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250))

                ' Only the Id comes from the saved record. Data and Title are copied from the
                ' object built above.
                Return InovarServices.ValidationResult(Of RelatorioEstatisticoItem).ValidResult(New RelatorioEstatisticoItem() With {.Id = newReg.Id, .Data = dadosGuardarBase.Data, .Title = dadosGuardarBase.Title})

            Catch ex As Exception
                ' Callers get a not-valid result carrying the exception message.
                Return InovarServices.ValidationResult(Of RelatorioEstatisticoItem).NotValidResult(ex.Message, Nothing)
            End Try

        End Function

        Public Shared Sub Delete(id As Integer, user As String, ip As String)
            IdentDataConnection.DeleteByIdParam(Of IdentOrmModel.RelatorioEstatisticoTurma)(id)
        End Sub
    End Class

End Namespace
