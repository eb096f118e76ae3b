' Keeps a process-wide, lazily built dictionary from user key to a full name and a short name, and
' manages the manual profiles of the INOVARALUNOS application in the identification database. Name
' lookups, RestartUsers and the single-entry updates all take semaforoFillHash, so the dictionary
' is read and changed by one thread at a time. The updates do nothing until a first lookup or
' RestartUsers has built it. FillHash fills the dictionary from three sources: teacher-linked
' users, the NomesUtilizadores table and, when the personnel subsystem is on, that application's
' users. The profile methods read and change PerfilDaAplicacao, PerfisManuais and
' UtilizadorNoPerfil, and only create and rename are serialized on a separate lock.
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.StringExt
Imports InovarMais.Core.Extensions.Collections
Imports SubSonic
Imports InovarDal.DALIDENT
Imports InovarDal.DALPESSOAL
Imports System.Data.SqlClient

Public Class UserNameCache

    ''' <summary>
    ''' Item1 is the full name and Item2 the short name. FillHash stores boxed Int32 keys, and
    ''' Object keys compare by type and value, so a lookup with a Long 5 or the string "5" misses an
    ''' entry stored under Integer 5.
    ''' </summary>
    Private Shared hash As Dictionary(Of Object, Tuple(Of String, String))
    ''' <summary>
    ''' Used only by CriaTipoUtilizadorPrograma and AlteraTipoUtilizadorPrograma, so their
    ''' check-then-write sequences do not interleave within this process.
    ''' </summary>
    Private Shared semaforoCriaEditaPerfil As New Object()
    Private Shared semaforoFillHash As New Object()

    ''' <summary>
    ''' The untyped id is an Object. An unknown id gives an empty string, not an error.
    ''' </summary>
    Public Shared ReadOnly Property GetUserShortName(id) As String
        Get
            Return GetUserFullName(id, True)
        End Get
    End Property

    Public Shared ReadOnly Property GetUserFullName(id) As String
        Get
            Return GetUserFullName(id, False)
        End Get
    End Property
    ''' <summary>
    ''' Shared by both public properties. The flag picks Item2 (short name) over Item1 (full name).
    ''' </summary>
    Private Shared ReadOnly Property GetUserFullName(id As Object, usaNomeReduzido As Boolean) As String
        Get
            ' The first lookup fills the cache under semaforoFillHash, the same lock that
            ' RestartUsers and the update methods take.
            SyncLock semaforoFillHash
                If hash Is Nothing Then FillHash()
                ' A missing key returns "" instead of throwing, so callers cannot tell an unknown
                ' user from one whose name is empty.
                If hash.ContainsKey(id) = False Then
                    Return ""
                End If
                Return If(usaNomeReduzido, hash(id).Item2, hash(id).Item1)
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Both callers hold semaforoFillHash around this call, and the dictionary must not be touched
    ''' here without it.
    ''' </summary>
    Private Shared Sub FillHash()

        ' The new empty dictionary is published before any query runs. Callers hold
        ' semaforoFillHash, so reads wait for the refill. If a query throws, hash stays non-null
        ' and partly filled, and lookups will not trigger another fill.
        hash = New Dictionary(Of Object, Tuple(Of String, String))

        ' Despite its name, this list receives the key of every row in the merged table, including
        ' the NomesUtilizadores rows. It is later used to leave those users out of the personnel
        ' query.
        Dim pkUtilizadoresComProfessores As New List(Of Integer)

        Dim _utilService As New InovarProfissionalDAL.DAL.UtilService

        ' Teacher links joined to Professor. The constant ComNomeReduzido = 1 marks rows whose
        ' short name is stored in the database.
        Using dt As DataTable = DB.Select(LigacaoUtilizadorProfessor.Columns.Fk_Utilizador & " Fk_Utilizador",
                                          Professor.Columns.Nome & " Nome",
                                          Professor.Columns.NomeReduzido & " NomeReduzido",
                                          "CAST(1 AS BIT) ComNomeReduzido") _
                 .From(LigacaoUtilizadorProfessor.Schema) _
                 .InnerJoin(Professor.Pk_ProfessorColumn, LigacaoUtilizadorProfessor.Fk_ProfessorColumn) _
                 .ExecuteDataSet.Tables(0)

            ' Runs on a separate connection and fetches only users absent from the teacher result.
            ' Nome is copied into NomeReduzido with the flag 0, so the loop below derives their
            ' short name. The Merge lets a single loop handle both sources.
            Using dtAux = SQL.Q(Vars.Config.UtilizadoresCnnStr, "SELECT Fk_Utilizador, Nome, Nome AS NomeReduzido, CAST(0 AS BIT) ComNomeReduzido FROM NomesUtilizadores WHERE FK_Utilizador NOT IN {0}".FormatWith(GLOBAL_.UtilService.BuildIN(dt.Distinct("Fk_Utilizador"))))
                dt.Merge(dtAux)
            End Using

            For Each dr As DataRow In dt.Rows
                Dim pkUtilizador As Int32 = dr.Try("Fk_Utilizador", 0)

                pkUtilizadoresComProfessores.Add(pkUtilizador)

                ' For flagged teacher rows the stored short name is used as is. For other rows
                ' DaNomeReduzido derives it from the NomeReduzido column, which for them holds the
                ' full name.
                Dim nomeReduzido As String = If(dr.Try(Of Boolean)("ComNomeReduzido", False),
                                                dr.Try(Of String)("NomeReduzido", ""),
                                                _utilService.DaNomeReduzido(dr.Try(Of String)("NomeReduzido", "")))
                ' The indexer overwrites, so a user linked to two teachers keeps the names of
                ' whichever row comes last.
                hash(pkUtilizador) = Tuple.Create(dr.Try(Of String)("Nome", ""), nomeReduzido)
            Next

            ' Only the personnel step is inside this Try, and any exception from it is discarded.
            ' The entries already added from the first two sources stay in the cache.
            Try

                'Se estiver ativa a aplicação de Gestão de Pessoal (Finanças) adicionamos os utilizadores que lá forem criados
                If SubSistema.TemPessoal Then

                    Dim strSql = "select PK_Utilizador "
                    strSql += "FROM utilizador inner join utilizadornoperfil on PK_Utilizador = FK_Utilizador inner join PerfilDaAplicacao on PK_PerfilDaAplicacao = FK_PerfilDaAplicacao "
                    strSql += "inner join Aplicacao on PK_Aplicacao = FK_Aplicacao "
                    strSql += "where UPPER(Aplicacao.Nome) = 'GESTPESSOALACORES' "
                    ' The NOT IN clause is added only when there is at least one key to exclude.
                    If pkUtilizadoresComProfessores.Count > 0 Then
                        strSql += "AND (PK_Utilizador NOT IN " & GLOBAL_.UtilService.BuildIN(pkUtilizadoresComProfessores) & ") "
                    End If

                    Dim dtfinancasutilizadores As DataTable = SQL.Q(BdItem.Identificacao, strSql)

                    If dtfinancasutilizadores.Rows.Count > 0 Then
                        ' The list is reused to hold the personnel users' keys for the name query
                        ' on the Pessoal database.
                        pkUtilizadoresComProfessores = dtfinancasutilizadores.ColumnAsList("PK_Utilizador")
                        strSql = "SELECT " & Pessoal.Fk_TabelaUtilizadoresColumn.QualifiedName & ", " & Pessoal.NomeColumn.QualifiedName & " "
                        strSql += "FROM " & Tables.Pessoal & "  "

                        strSql += "WHERE (" & Pessoal.Fk_TabelaUtilizadoresColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(pkUtilizadoresComProfessores) & ") "
                        Dim dtutilizadores As DataTable = SQL.Q(BdItem.Pessoal, strSql)

                        For Each dr As DataRow In dtutilizadores.Rows
                            Dim pkUtilizador As Int32 = dr.Try("Fk_TabelaUtilizadores", 0)
                            ' Personnel names only fill gaps: an existing key keeps its earlier
                            ' names, and a key repeated within this result keeps its first row.
                            If Not hash.ContainsKey(pkUtilizador) Then
                                Dim nomeReduzido As String = _utilService.DaNomeReduzido(dr.Try(Of String)("Nome", ""))
                                hash.Add(pkUtilizador, Tuple.Create(dr.Try(Of String)("Nome", ""), nomeReduzido))
                            End If
                        Next

                    End If

                End If

            Catch ex As Exception

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Does nothing before the first fill, because the fill will read the database anyway.
    ''' Otherwise it overwrites any entry, and the key should be a boxed Integer to match the filled
    ''' entries.
    ''' </summary>
    Public Shared Sub AddItem(pkUtilizador As Object, Nome As String)
        SyncLock semaforoFillHash
            If hash Is Nothing Then Return

            Dim _utilService As New InovarProfissionalDAL.DAL.UtilService
            Dim nomeReduzido As String = _utilService.DaNomeReduzido(Nome)
            hash(pkUtilizador) = Tuple.Create(Nome, nomeReduzido)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Removing a key that is not present has no effect.
    ''' </summary>
    Public Shared Sub RemoveItem(pkUtilizador)
        SyncLock semaforoFillHash
            If hash Is Nothing Then Return

            hash.Remove(pkUtilizador)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Rebuilds the dictionary from the databases, dropping every change made through AddItem,
    ''' UpsertUserName, RemoveItem or ReplaceUserKey. It also works as the first build.
    ''' </summary>
    Public Shared Sub RestartUsers()
        SyncLock semaforoFillHash
            FillHash()
        End SyncLock

    End Sub

    ''' <summary>
    ''' The Integer parameters box to Int32, matching the keys stored by FillHash.
    ''' </summary>
    Public Shared Sub ReplaceUserKey(pkUserOld As Integer, pkUserNew As Integer)
        SyncLock semaforoFillHash
            If hash Is Nothing Then Return
            ' If the old key is absent, the new key gets ("", ""), which lookups then return as
            ' empty names.
            Dim nomes As Tuple(Of String, String) = hash.Try(Of Object, Tuple(Of String, String))(pkUserOld, Tuple.Create("", ""))
            hash.Remove(pkUserOld)
            hash(pkUserNew) = nomes
        End SyncLock
    End Sub

    ''' <summary>
    ''' Same effect as AddItem, but the Integer parameter guarantees the key type matches the filled
    ''' entries.
    ''' </summary>
    Public Shared Sub UpsertUserName(userId As Integer, name As String)
        SyncLock semaforoFillHash
            If hash Is Nothing Then Return
            Dim _utilService As New InovarProfissionalDAL.DAL.UtilService
            Dim nomeReduzido As String = _utilService.DaNomeReduzido(name)
            hash(userId) = Tuple.Create(name, nomeReduzido)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Finds the profile by a case-insensitive name within the INOVARALUNOS application. A key of 0
    ''' means no match, and then nothing is updated. The new name is stored exactly as passed, not
    ''' uppercased.
    ''' </summary>
    Public Shared Sub AlteraTipoUtilizadorPrograma(nomeactual As String, novonome As String)
        SyncLock semaforoCriaEditaPerfil
            Dim strsql As String = "SELECT PK_PerfilDaAplicacao "
            strsql += "FROM Aplicacao INNER JOIN PerfilDaAplicacao ON Aplicacao.PK_Aplicacao = PerfilDaAplicacao.FK_Aplicacao "
            strsql += "WHERE UPPER(Aplicacao.Nome) = @APP AND UPPER(PerfilDaAplicacao.Nome) = @nome "

            Using dt As DataTable = SQL.Q(BdItem.Identificacao, strsql, _
                                          SQL.Parameter(Of String)("APP", "INOVARALUNOS"), _
                                          SQL.Parameter(Of String)("nome", UCase(nomeactual)))

                Dim pkPerfilApp As Integer = dt.FirstCell(Of Integer)(0)
                If pkPerfilApp = 0 Then Return

                SQL.X(BdItem.Identificacao, "UPDATE PerfilDaAplicacao SET Nome = @novonome WHERE PK_PerfilDaAplicacao = @pkPerfilApp ", SQL.Parameter(Of String)("novonome", novonome), _
                      SQL.Parameter(Of Integer)("pkPerfilApp", pkPerfilApp))
            End Using

        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns early if a profile of that name already exists, case-insensitively. Otherwise it
    ''' finds the application key, inserts the profile, reads back the new key and adds a
    ''' PerfisManuais row that marks the profile as manual.
    ''' </summary>
    Public Shared Sub CriaTipoUtilizadorPrograma(nome As String)

        SyncLock semaforoCriaEditaPerfil

            Dim strsql As String = "SELECT PK_PerfilDaAplicacao "
            strsql += "FROM Aplicacao INNER JOIN PerfilDaAplicacao ON Aplicacao.PK_Aplicacao = PerfilDaAplicacao.FK_Aplicacao "
            strsql += "WHERE UPPER(Aplicacao.Nome) = @APP AND UPPER(PerfilDaAplicacao.Nome) = @nome "

            Using dt As DataTable = SQL.Q(BdItem.Identificacao, strsql, _
                                          SQL.Parameter(Of String)("APP", "INOVARALUNOS"), _
                                          SQL.Parameter(Of String)("nome", UCase(nome)))

                Dim exists As Boolean = dt.Rows.Count > 0
                ' Exiting here also leaves the SyncLock, so a later call can proceed.
                If exists Then Return

            End Using

            strsql = "SELECT PK_Aplicacao "
            strsql += "FROM Aplicacao "
            strsql += "WHERE UPPER(Aplicacao.Nome) = @APP "
            strsql += "GROUP BY PK_Aplicacao "

            Using dt As DataTable = SQL.Q(BdItem.Identificacao, strsql, _
                          SQL.Parameter(Of String)("APP", "INOVARALUNOS"))

                Dim idaplicacao As Integer = dt.FirstCell(Of Integer)(0)
                ' With no INOVARALUNOS application row nothing is inserted.
                If idaplicacao = 0 Then Return

                SQL.X(BdItem.Identificacao, "INSERT INTO PerfilDaAplicacao (Nome, FK_Aplicacao) VALUES (@nome, @idaplicacao)", _
                      SQL.Parameter(Of String)("nome", nome), _
                      SQL.Parameter(Of Integer)("idaplicacao", idaplicacao))


                strsql = "SELECT PK_PerfilDaAplicacao "
                strsql += "FROM PerfilDaAplicacao "
                ' Matches Nome exactly, without UPPER, because it was just inserted with that
                ' exact value.
                strsql += "WHERE Nome = @nome and FK_Aplicacao = @idaplicacao"

                Using dt2 As DataTable = SQL.Q(BdItem.Identificacao, strsql, _
                              SQL.Parameter(Of String)("nome", nome), _
                              SQL.Parameter(Of Integer)("idaplicacao", idaplicacao))
                    Dim pkPerfil As Integer = dt2.FirstCell(Of Integer)(0)

                    ' The PerfisManuais row is written only when the read-back found the new
                    ' profile.
                    If pkPerfil = 0 Then Return

                    SQL.X(BdItem.Identificacao, "INSERT INTO PerfisManuais (FK_PerfilDaAplicacao) VALUES (@idperfil)", _
                      SQL.Parameter(Of Integer)("idperfil", pkPerfil))


                End Using
            End Using
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns the distinct names of all manual profiles, not filtered by application and without
    ''' taking either lock. An empty result gives a new empty list.
    ''' </summary>
    Public Shared Function GetListaPerfisManuais() As List(Of String)
        Dim strSql As String = ""

        strSql = "SELECT Nome "
        strSql += "FROM PerfisManuais INNER JOIN PerfilDaAplicacao ON PerfisManuais.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao "

        Dim dt As DataTable = SQL.Q(BdItem.Identificacao, strSql)
        If dt.Rows.Count = 0 Then Return New List(Of String)

        Return dt.Select.Distinct(Of String)("Nome").ToList
    End Function

    ''' <summary>
    ''' Looks the profile up the same case-insensitive way as the other methods. It removes user
    ''' memberships, then the manual marker, then the profile itself, so the rows that reference the
    ''' profile key go before the profile row.
    ''' </summary>
    Public Shared Sub ApagaTipoUtilizadorPrograma(nomeperfil As String)
        Dim strsql As String = "SELECT PK_PerfilDaAplicacao "
        strsql += "FROM Aplicacao INNER JOIN PerfilDaAplicacao ON Aplicacao.PK_Aplicacao = PerfilDaAplicacao.FK_Aplicacao "
        strsql += "WHERE UPPER(Aplicacao.Nome) = @APP AND UPPER(PerfilDaAplicacao.Nome) = @nome "

        Using dt As DataTable = SQL.Q(BdItem.Identificacao, strsql, _
                                      SQL.Parameter(Of String)("APP", "INOVARALUNOS"), _
                                      SQL.Parameter(Of String)("nome", UCase(nomeperfil)))

            Dim idperfil As Integer = dt.FirstCell(Of Integer)(0)
            SQL.X(BdItem.Identificacao, "DELETE UtilizadorNoPerfil WHERE FK_PerfilDaAplicacao = @idperfil", SQL.Parameter(Of Integer)("idperfil", idperfil))
            SQL.X(BdItem.Identificacao, "DELETE PerfisManuais WHERE FK_PerfilDaAplicacao = @idperfil", SQL.Parameter(Of Integer)("idperfil", idperfil))
            SQL.X(BdItem.Identificacao, "DELETE PerfilDaAplicacao WHERE PK_PerfilDaAplicacao = @idperfil", SQL.Parameter(Of Integer)("idperfil", idperfil))
        End Using
    End Sub

    ''' <summary>
    ''' The ODBC escape fn UCASE gives the same case-insensitive match on application and profile
    ''' name as UPPER does elsewhere. The result is true when at least one user belongs to the
    ''' profile.
    ''' </summary>
    Public Shared Function TemUtilizadoresAssociados(nomeperfil As String) As Boolean
        Dim strsql As String = ""

        strsql = "SELECT PK_UtilizadorNoPerfil "
        strsql += "FROM UtilizadorNoPerfil "
        strsql += "INNER JOIN PerfilDaAplicacao ON UtilizadorNoPerfil.FK_PerfilDaAplicacao = PerfilDaAplicacao.PK_PerfilDaAplicacao "
        strsql += "INNER JOIN Aplicacao ON PerfilDaAplicacao.FK_Aplicacao = Aplicacao.PK_Aplicacao "
        strsql += "WHERE ({ fn UCASE(Aplicacao.Nome) } = @APP_NAME) AND ({ fn UCASE(PerfilDaAplicacao.Nome) } = @nomeperfil) "
        Dim dt As DataTable = SQL.Q(BdItem.Identificacao, strsql, _
                                    SQL.Parameter(Of String)("APP_NAME", "INOVARALUNOS"), _
                                    SQL.Parameter(Of String)("nomeperfil", UCase(nomeperfil)))

        Return dt.Rows.Count > 0
    End Function

End Class
