' Minutes of meetings: of other structures (AtasOutrasFactory) and of departments and groups
' (AtasDepartamentoFactory), with the departments and structures they belong to.
Imports InovarDal.IdentOrmModel

Namespace InovarDal.DataAcessFactorys

    ''' <summary>
    ''' Queries shared by both minute factories. Each one reads one table by the minutes' key
    ''' through DalSql.Ident.
    ''' </summary>
    Friend NotInheritable Class AtasComum

        ''' <summary>
        ''' Returns Nothing when there is no row with that key. The column list serves both
        ''' AtaOutras and AtaDepartamento, so any column either one reads must stay in the SELECT.
        ''' </summary>
        Public Shared Function Linha(id As Integer) As DataRow
            Dim dt = DalSql.Q(DalSql.Ident, "SELECT pk_ata, tipo, fk_estruturaata, fk_departamento, grupo, numero, data, fk_sala, fk_presidente, fk_secretario, textoata FROM ata WHERE pk_ata = @id", "id", id)
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Function

        Public Shared Function OrdemDeTrabalhos(id As Integer) As List(Of String)
            ' The items come in the ordem column's order, and a null text becomes "".
            Return DalSql.Q(DalSql.Ident, "SELECT texto FROM ataordemtrabalhos WHERE fk_ata = @id ORDER BY ordem", "id", id).Rows.Cast(Of DataRow)().Select(Function(r) If(DalSql.V(Of String)(r, "texto"), "")).ToList()
        End Function

        Public Shared Function OutrosElementos(id As Integer) As List(Of OutroElementoAta)
            ' The elements come in the order of their own keys.
            Return DalSql.Q(DalSql.Ident, "SELECT servico, nome FROM ataoutroelemento WHERE fk_ata = @id ORDER BY pk_ataoutroelemento", "id", id).Rows.Cast(Of DataRow)().Select(Function(r) New OutroElementoAta With {
                .Servico = DalSql.V(Of String)(r, "servico"), .Nome = DalSql.V(Of String)(r, "nome")}).ToList()
        End Function

        Public Shared Function IdsAnexos(id As Integer) As List(Of Integer)
            ' The attached file keys come back in ascending order.
            Return DalSql.Ints(DalSql.Q(DalSql.Ident, "SELECT fk_ficheiro FROM ataanexo WHERE fk_ata = @id ORDER BY fk_ficheiro", "id", id), "fk_ficheiro")
        End Function

        Public Shared Function Participantes(id As Integer) As DataTable
            ' Ordered by group and then by participant, so each group's list in GetAta fills in
            ' ascending participant order.
            Return DalSql.Q(DalSql.Ident, "SELECT fk_participante, grupo FROM ataparticipante WHERE fk_ata = @id ORDER BY grupo, fk_participante", "id", id)
        End Function

    End Class

    Public NotInheritable Class AtasOutrasFactory

        Private Sub New()
        End Sub

        ''' <summary>The minutes, or Nothing.</summary>
        Public Shared Function GetAtaById(id As Integer) As AtaOutras
            ' The list fields are loaded only after the minutes row is found, each by its own
            ' query.
            Dim r = AtasComum.Linha(id)
            If r Is Nothing Then Return Nothing
            Return New AtaOutras With {
                .Id = id,
                .IdEstruturaAta = DalSql.V(Of Integer)(r, "fk_estruturaata"),
                .Numero = DalSql.V(Of Integer)(r, "numero"),
                .Data = DalSql.V(Of Date)(r, "data"),
                .IdSala = DalSql.V(Of Integer)(r, "fk_sala"),
                .IdUtilizadorPresidente = DalSql.V(Of Integer)(r, "fk_presidente"),
                .IdUtilizadorSecretario = DalSql.V(Of Integer)(r, "fk_secretario"),
                .TextoAta = If(DalSql.V(Of String)(r, "textoata"), ""),
                .OrdemDeTrabalhos = AtasComum.OrdemDeTrabalhos(id),
                .OutrosElementos = AtasComum.OutrosElementos(id),
                .IdsAnexos = AtasComum.IdsAnexos(id)}
        End Function

        ''' <summary>The structure that holds the meetings, or Nothing.</summary>
        Public Shared Function GetById(idEstruturaAta As Integer) As EstruturaAta
            Dim dt = DalSql.Q(DalSql.Ident, "SELECT pk_estruturaata, designacao FROM estruturaata WHERE pk_estruturaata = @id", "id", idEstruturaAta)
            If dt.Rows.Count = 0 Then Return Nothing
            Return New EstruturaAta With {.Id = idEstruturaAta, .Designacao = DalSql.V(Of String)(dt.Rows(0), "designacao")}
        End Function

        ''' <summary>The users who took part in the meeting.</summary>
        Public Shared Function GetIdsUserParticipantesAta(idAta As Integer) As List(Of Integer)
            ' Distinct removes repeats when one participant sits in several groups. For example,
            ' rows (5,"A"), (5,"B"), (7,"A") give [5, 7].
            Return DalSql.Ints(AtasComum.Participantes(idAta), "fk_participante").Distinct().ToList()
        End Function

    End Class

    Public NotInheritable Class AtasDepartamentoFactory

        Private Sub New()
        End Sub

        ''' <summary>The minutes of a department's or group's meeting, or Nothing.</summary>
        Public Shared Function GetAta(id As Integer) As AtaDepartamento
            ' Returns Nothing when there is no minutes row. Otherwise it fills the same shared
            ' fields as GetAtaById, plus the type, department and group.
            Dim r = AtasComum.Linha(id)
            If r Is Nothing Then Return Nothing
            Dim ata As New AtaDepartamento With {
                .Id = id,
                .Tipo = DalSql.V(Of Atas.TipoAta)(r, "tipo"),
                .IdDepartamento = DalSql.V(Of Integer)(r, "fk_departamento"),
                .Grupo = DalSql.V(Of String)(r, "grupo"),
                .Numero = DalSql.V(Of Integer)(r, "numero"),
                .Data = DalSql.V(Of Date)(r, "data"),
                .IdSala = DalSql.V(Of Integer)(r, "fk_sala"),
                .IdPresidente = DalSql.V(Of Integer)(r, "fk_presidente"),
                .IdSecretario = DalSql.V(Of Integer)(r, "fk_secretario"),
                .TextoAta = If(DalSql.V(Of String)(r, "textoata"), ""),
                .OrdemDeTrabalhos = AtasComum.OrdemDeTrabalhos(id),
                .OutrosElementos = AtasComum.OutrosElementos(id),
                .IdsAnexos = AtasComum.IdsAnexos(id)}
            For Each p As DataRow In AtasComum.Participantes(id).Rows
                ' A null group is mapped to "", because a Dictionary cannot take Nothing as a key.
                ' All participants without a group therefore share one entry.
                Dim grupo = If(DalSql.V(Of String)(p, "grupo"), "")
                ' Each group's list is created the first time that group is seen.
                If Not ata.GruposDepartamento.ContainsKey(grupo) Then ata.GruposDepartamento(grupo) = New List(Of Integer)
                ata.GruposDepartamento(grupo).Add(DalSql.V(Of Integer)(p, "fk_participante"))
            Next
            Return ata
        End Function

    End Class

    Public NotInheritable Class DepartamentosFactory

        Private Sub New()
        End Sub

        ''' <summary>The department, or Nothing.</summary>
        Public Shared Function GetById(id As Integer) As Departamento
            Dim dt = DalSql.Q(DalSql.Ident, "SELECT pk_departamento, designacao FROM departamento WHERE pk_departamento = @id", "id", id)
            ' Returns Nothing when no department has that key.
            If dt.Rows.Count = 0 Then Return Nothing
            Return New Departamento With {.Id = id, .Designacao = DalSql.V(Of String)(dt.Rows(0), "designacao")}
        End Function

    End Class

    Public NotInheritable Class CursoAreaEducacaoFormacaoArtisticoFactory

        Private Sub New()
        End Sub

        ''' <summary>The area of education and training of the course with that internal code, or Nothing.</summary>
        Public Shared Function GetByCodigoInterno(codigoInterno As String) As CursoAreaEducacaoFormacaoArtistico
            ' ORDER BY 1 sorts by the key, so when several rows share an internal code, the one
            ' with the lowest key is returned.
            Dim dt = DalSql.Q(DalSql.Ident, "SELECT pk_cursoareaeducacaoformacaoartistico, codigointerno, nomeaef FROM cursoareaeducacaoformacaoartistico WHERE codigointerno = @c ORDER BY 1", "c", codigoInterno)
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            Return New CursoAreaEducacaoFormacaoArtistico With {
                .Id = DalSql.V(Of Integer)(r, "pk_cursoareaeducacaoformacaoartistico"),
                .CodigoInterno = DalSql.V(Of String)(r, "codigointerno"),
                .NomeAEF = DalSql.V(Of String)(r, "nomeaef")}
        End Function

    End Class

End Namespace
