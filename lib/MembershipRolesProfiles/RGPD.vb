Namespace MembershipRolesProfiles.RGPD

    ''' <summary>Who an RGPD log entry names: the user who consulted, or a holder of the data consulted.</summary>
    Public Enum RGPD_TipoEntidade
        ''' <summary>
        ''' SaveEntidade stores CInt(Tipo), so these positions are what the table holds: Utilizador
        ''' 0 through Outro 7. Reordering or inserting members changes the meaning of stored rows.
        ''' </summary>
        Utilizador
        Aluno
        EncarregadoEducacao
        Pai
        Mae
        Docente
        NaoDocente
        Outro
    End Enum

    ''' <summary>A person that an RGPD log entry names.</summary>
    <Serializable>
    Public Class RGPD_LOG_Entidade
        Public Property Nome As String
        Public Property Nif As String
        Public Property Identificacao As String
        Public Property Email As String
        Public Property Telefone As String
        Public Property Morada As String
        Public Property IdEntidade As Integer
        Public Property Username As String
        Public Property Utilizador As String
        Public Property Tipo As RGPD_TipoEntidade

        Public Sub New()
        End Sub

        Public Sub New(nome As String, nif As String, identificacao As String, email As String, telefone As String, morada As String,
                       idEntidade As Integer, username As String, utilizador As String, tipo As RGPD_TipoEntidade)
            Me.Nome = nome
            Me.Nif = nif
            Me.Identificacao = identificacao
            Me.Email = email
            Me.Telefone = telefone
            Me.Morada = morada
            Me.IdEntidade = idEntidade
            Me.Username = username
            Me.Utilizador = utilizador
            Me.Tipo = tipo
        End Sub
    End Class

    ''' <summary>
    ''' One consultation of personal data: who consulted (Utilizador), whose data (TitularesDados),
    ''' which fields (Detalhes), from where (IP, Modulo, Vista). Save writes it to RGPD_Log and
    ''' RGPD_Log_Entidade.
    ''' </summary>
    <Serializable>
    Public Class RGPD_Log
        Public Property Id As Integer
        ''' <summary>
        ''' Stamped when the object is created, not when Save runs.
        ''' </summary>
        Public Property DataHora As Date = Date.Now
        Public Property IP As String
        Public Property Modulo As String
        Public Property Vista As String
        Public Property Utilizador As RGPD_LOG_Entidade
        ''' <summary>
        ''' Both lists start empty, so a log built with the parameterless constructor can be saved
        ''' without null checks.
        ''' </summary>
        Public Property TitularesDados As New List(Of RGPD_LOG_Entidade)
        Public Property Detalhes As New List(Of String)

        Public Sub New()
        End Sub

        Public Sub New(ip As String, modulo As String, vista As String, utilizador As RGPD_LOG_Entidade,
                       titularesDados As List(Of RGPD_LOG_Entidade), detalhes As List(Of String))
            Me.IP = ip
            Me.Modulo = modulo
            Me.Vista = vista
            Me.Utilizador = utilizador
            ' Nothing arguments keep the empty default lists.
            If titularesDados IsNot Nothing Then Me.TitularesDados = titularesDados
            If detalhes IsNot Nothing Then Me.Detalhes = detalhes
        End Sub

        ''' <summary>
        ''' A Nothing person is skipped. consultou is True for the consulting user and False for
        ''' each data holder. A Nothing connection name makes Db use the default "Utilizadores"
        ''' string.
        ''' </summary>
        Private Shared Sub SaveEntidade(idLog As Integer, e As RGPD_LOG_Entidade, consultou As Boolean)
            If e Is Nothing Then Return
            Db.X(Nothing, "INSERT INTO RGPD_Log_Entidade (Fk_RGPD_Log, Consultou, Tipo, IdEntidade, Nome, Nif, Identificacao, Email, Telefone, Morada, Username, Utilizador) " &
                 "VALUES (@l, @c, @t, @i, @n, @nif, @ident, @e, @tel, @m, @u, @ut)",
                 "l", idLog, "c", consultou, "t", CInt(e.Tipo), "i", e.IdEntidade, "n", e.Nome, "nif", e.Nif, "ident", e.Identificacao,
                 "e", e.Email, "tel", e.Telefone, "m", e.Morada, "u", e.Username, "ut", e.Utilizador)
        End Sub

        ''' <summary>Writes the entry and the people it names.</summary>
        Public Sub Save()
            ' Detalhes is joined into one text field, e.g. {"Nome", "Morada"} becomes "Nome,
            ' Morada", and a Nothing list becomes empty. RETURNING yields the new key, which is
            ' why Q rather than X is used.
            Dim dt = Db.Q(Nothing, "INSERT INTO RGPD_Log (DataHora, IP, Modulo, Vista, Detalhes) VALUES (@d, @ip, @m, @v, @det) RETURNING Pk_RGPD_Log",
                          "d", DataHora, "ip", IP, "m", Modulo, "v", Vista, "det", String.Join(", ", If(Detalhes, New List(Of String))))
            ' The key is kept on the object and passed to each entity row. Every insert opens its
            ' own connection with no shared transaction, so a failure part-way leaves the log row
            ' with only some entities.
            Id = CInt(dt.Rows(0)(0))
            SaveEntidade(Id, Utilizador, True)
            If TitularesDados IsNot Nothing Then
                For Each t In TitularesDados
                    SaveEntidade(Id, t, False)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Nothing items are skipped. Entries are saved in order, so an exception stops the rest
        ''' while earlier ones stay written.
        ''' </summary>
        Public Shared Sub Save(logs As IEnumerable(Of RGPD_Log))
            If logs Is Nothing Then Return
            For Each l In logs
                If l IsNot Nothing Then l.Save()
            Next
        End Sub
    End Class

End Namespace
