Imports InovarMais.Core.Shared
Imports Newtonsoft.Json.Linq

Namespace InovarServices

    ''' <summary>
    ''' The extra data of a class: one JSON object per class and application (table
    ''' dadosextraturma), with one entry per configuration. A configuration type is stored under
    ''' the name of its Key (see KeyOf) or, when it has none, under its own type name.
    ''' </summary>
    Public Interface IDadosExtraTurmaService

        ''' <summary>
        ''' The member names are the JSON property names in the stored object. Exists looks entries
        ''' up by chave.ToString(), so renaming a member changes which stored entry is found.
        ''' </summary>
        Enum Key
            ConfigAval
            Avaliacoes
            Sumarios
            ConfigComportamento
            TemComportamentoEditavel
            Impressao
        End Enum

        Function GetDadosExtraRaw(idTurma As Integer) As String
        Function [Get](Of T)(idTurma As Integer) As T
        Function [Get](Of T)(dadosExtraRaw As String) As T
        Function Exists(idTurma As Integer, chave As Key) As Boolean
        Function Exists(dadosExtraRaw As String, chave As Key) As Boolean
        Sub [Set](Of T)(idTurma As Integer, valor As T)
        Sub [Set](Of T)(idTurma As Integer, valor As T, utilizador As String, ip As String)

    End Interface

    Partial Public Class DadosExtraTurmaService
        Implements IDadosExtraTurmaService

        ''' <summary>
        ''' This is the value of the aplicacao column. Every read and write filters on it together
        ''' with fk_turma, so one class can have a separate row for each application.
        ''' </summary>
        Protected Overridable ReadOnly Property Aplicacao As String
            Get
                Return "EB"
            End Get
        End Property

        ''' <summary>The name a configuration type is stored under.</summary>
        Friend Shared Function KeyOf(tipo As Type) As String
            ' Only the simple type name is compared, not the namespace, so two types with the same
            ' Name share one entry. For example, ConfigTurmaAvaliacao is stored under
            ' "Avaliacoes", while an unmapped type called Foo is stored under "Foo".
            Select Case tipo.Name
                Case "ConfigTurmaAvaliacao" : Return IDadosExtraTurmaService.Key.Avaliacoes.ToString()
                Case "ConfigTurmaAvaliacaoSemestres" : Return IDadosExtraTurmaService.Key.ConfigAval.ToString()
                Case "ConfigTurmaSumario" : Return IDadosExtraTurmaService.Key.Sumarios.ToString()
                Case "ConfigTurmaComportamento" : Return IDadosExtraTurmaService.Key.ConfigComportamento.ToString()
                Case "ConfigTurmaImpressao" : Return IDadosExtraTurmaService.Key.Impressao.ToString()
                Case Else : Return tipo.Name
            End Select
        End Function

        ''' <summary>
        ''' Blank or malformed JSON becomes an empty object. Reads then return defaults, and a Set
        ''' over malformed text writes a fresh object that holds only the new entry.
        ''' </summary>
        Friend Shared Function Parse(raw As String) As JObject
            If String.IsNullOrWhiteSpace(raw) Then Return New JObject()
            Try
                Return JObject.Parse(raw)
            Catch ex As Newtonsoft.Json.JsonReaderException
                Return New JObject()
            End Try
        End Function

        ''' <summary>
        ''' A missing entry, or one holding JSON null, yields a new T from Activator.CreateInstance.
        ''' This needs T to be a value type or to have a public parameterless constructor.
        ''' </summary>
        Friend Shared Function Read(Of T)(obj As JObject) As T
            Dim tok As JToken = obj(KeyOf(GetType(T)))
            If tok Is Nothing OrElse tok.Type = JTokenType.Null Then Return Activator.CreateInstance(Of T)()
            Return tok.ToObject(Of T)()
        End Function

        Public Function GetDadosExtraRaw(idTurma As Integer) As String Implements IDadosExtraTurmaService.GetDadosExtraRaw
            ' Db.S returns Nothing both when there is no row and when dados is NULL; both become
            ' "", which Parse reads as an empty object.
            Dim o = Db.S("SELECT dados FROM dadosextraturma WHERE fk_turma = @t AND aplicacao = @a", "t", idTurma, "a", Aplicacao)
            Return If(o Is Nothing, "", CStr(o))
        End Function

        Public Function [Get](Of T)(idTurma As Integer) As T Implements IDadosExtraTurmaService.Get
            Return [Get](Of T)(GetDadosExtraRaw(idTurma))
        End Function

        Public Function [Get](Of T)(dadosExtraRaw As String) As T Implements IDadosExtraTurmaService.Get
            Return Read(Of T)(Parse(dadosExtraRaw))
        End Function

        Public Function Exists(idTurma As Integer, chave As IDadosExtraTurmaService.Key) As Boolean Implements IDadosExtraTurmaService.Exists
            Return Exists(GetDadosExtraRaw(idTurma), chave)
        End Function

        ''' <summary>
        ''' Only the presence of the property is tested. An entry stored as JSON null still counts
        ''' as existing, although Read would return a new T for it.
        ''' </summary>
        Public Function Exists(dadosExtraRaw As String, chave As IDadosExtraTurmaService.Key) As Boolean Implements IDadosExtraTurmaService.Exists
            Return Parse(dadosExtraRaw).ContainsKey(chave.ToString())
        End Function

        ''' <summary>
        ''' Passing Nothing for the user and ip stores NULL in both columns, because Db turns
        ''' Nothing parameter values into DBNull.
        ''' </summary>
        Public Sub [Set](Of T)(idTurma As Integer, valor As T) Implements IDadosExtraTurmaService.Set
            [Set](Of T)(idTurma, valor, Nothing, Nothing)
        End Sub

        ''' <summary>Stores the value and who changed it, from where.</summary>
        Public Sub [Set](Of T)(idTurma As Integer, valor As T, utilizador As String, ip As String) Implements IDadosExtraTurmaService.Set
            ' The whole document is loaded, only T's entry is replaced, and the whole document is
            ' written back, so the other configurations are kept. If the UPDATE affects 0 rows,
            ' the class has no row for this application yet, and it is inserted instead.
            Dim obj = Parse(GetDadosExtraRaw(idTurma))
            obj(KeyOf(GetType(T))) = JToken.FromObject(valor)
            ' Formatting.None writes compact JSON with no indentation or line breaks.
            Dim json = obj.ToString(Newtonsoft.Json.Formatting.None)
            If Db.X("UPDATE dadosextraturma SET dados = @d, utilizador = @u, ip = @ip, datamodificacao = now() WHERE fk_turma = @t AND aplicacao = @a",
                    "d", json, "u", utilizador, "ip", ip, "t", idTurma, "a", Aplicacao) = 0 Then
                Db.X("INSERT INTO dadosextraturma (fk_turma, aplicacao, dados, utilizador, ip, datamodificacao) VALUES (@t, @a, @d, @u, @ip, now())",
                     "t", idTurma, "a", Aplicacao, "d", json, "u", utilizador, "ip", ip)
            End If
        End Sub

    End Class

    ''' <summary>The extra data of the classes of the professional courses.</summary>
    Partial Public Class DadosExtraTurmaProfissionalService
        Inherits DadosExtraTurmaService

        ''' <summary>
        ''' This uses the same table and keys as the base service; only the aplicacao filter
        ''' differs.
        ''' </summary>
        Protected Overrides ReadOnly Property Aplicacao As String
            Get
                Return "PROFISSIONAL"
            End Get
        End Property
    End Class

    Public NotInheritable Class DadosExtraTurmaFactory
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The text of app is upper-cased and its underscores removed before searching for
        ''' "PROFISSIONAL". For example, "Ensino_Profissional" becomes "ENSINOPROFISSIONAL" and
        ''' matches. Anything that does not match is treated as the regular application.
        ''' </summary>
        Friend Shared Function EProfissional(app As AppItem) As Boolean
            Return app.ToString().ToUpperInvariant().Replace("_", "").Contains("PROFISSIONAL")
        End Function

        ''' <summary>The extra-data service of the application the class belongs to.</summary>
        Public Shared Function GetService(app As AppItem) As IDadosExtraTurmaService
            If EProfissional(app) Then Return New DadosExtraTurmaProfissionalService()
            Return New DadosExtraTurmaService()
        End Function
    End Class

    ''' <summary>
    ''' The extra data of many classes read in one query, for loops that need every class of a
    ''' school year.
    ''' </summary>
    Partial Public Class DadosExtraTurmaLookup

        ''' <summary>
        ''' The key is (is professional, class id), so the same class id can hold both its EB object
        ''' and its PROFISSIONAL object.
        ''' </summary>
        Private ReadOnly _dados As New Dictionary(Of Tuple(Of Boolean, Integer), JObject)

        ''' <summary>
        ''' The list is built once, then split into regular and professional ids, with one query per
        ''' application. The literals "EB" and "PROFISSIONAL" must match the Aplicacao values of the
        ''' two services.
        ''' </summary>
        Public Sub New(turmas As IEnumerable(Of Tuple(Of AppItem, Integer)))
            Dim lista = turmas.ToList()
            Dim basico = lista.Where(Function(x) Not DadosExtraTurmaFactory.EProfissional(x.Item1)).Select(Function(x) x.Item2)
            Dim prof = lista.Where(Function(x) DadosExtraTurmaFactory.EProfissional(x.Item1)).Select(Function(x) x.Item2)
            Carrega(False, "EB", basico)
            Carrega(True, "PROFISSIONAL", prof)
        End Sub

        Private Sub Carrega(profissional As Boolean, aplicacao As String, ids As IEnumerable(Of Integer))
            ' Arr removes duplicate ids. An empty group returns before querying, so no query runs
            ' for it.
            Dim arr = Db.Arr(ids)
            If arr.Length = 0 Then Return
            For Each r As DataRow In Db.Q("SELECT fk_turma, dados FROM dadosextraturma WHERE aplicacao = @a AND fk_turma = ANY(@t)", "a", aplicacao, "t", arr).Rows
                ' Assigning through the indexer rather than Add means a repeated row overwrites
                ' the earlier one instead of throwing.
                _dados(Tuple.Create(profissional, Db.I(r, "fk_turma"))) = DadosExtraTurmaService.Parse(Db.Str(r, "dados"))
            Next
        End Sub

        ''' <summary>
        ''' A class that was not loaded, or that has no row, gets a new empty JObject on every call.
        ''' Get then returns defaults, and Exists returns False.
        ''' </summary>
        Private Function Obj(app As AppItem, idTurma As Integer) As JObject
            Dim o As JObject = Nothing
            If _dados.TryGetValue(Tuple.Create(DadosExtraTurmaFactory.EProfissional(app), idTurma), o) Then Return o
            Return New JObject()
        End Function

        ''' <summary>
        ''' This reads the same way as DadosExtraTurmaService.Get, but from the preloaded objects,
        ''' without a query.
        ''' </summary>
        Public Function [Get](Of T)(app As AppItem, idTurma As Integer) As T
            Return DadosExtraTurmaService.Read(Of T)(Obj(app, idTurma))
        End Function

        Public Function Exists(app As AppItem, idTurma As Integer, chave As IDadosExtraTurmaService.Key) As Boolean
            Return Obj(app, idTurma).ContainsKey(chave.ToString())
        End Function

    End Class

End Namespace
