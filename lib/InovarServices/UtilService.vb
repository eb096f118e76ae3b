Imports System.Globalization
Imports System.Reflection
Imports System.Text

Namespace InovarServices.GLOBAL_

    Partial Public Class UtilService

        ''' <summary>
        ''' Copies each entry of the dictionary into the property of obj named by its key (keys
        ''' without such a property are left out); values are converted to the property's type.
        ''' </summary>
        Public Shared Sub SetValuesOfDictionaryTo(Of T)(valores As IDictionary, obj As T)
            If valores Is Nothing OrElse obj Is Nothing Then Return
            Dim tipo = obj.GetType()
            For Each k As Object In valores.Keys
                Dim p = tipo.GetProperty(CStr(k), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If p Is Nothing OrElse Not p.CanWrite Then Continue For
                Dim v = valores(k)
                If v Is Nothing OrElse IsDBNull(v) Then
                    p.SetValue(obj, If(p.PropertyType.IsValueType, Activator.CreateInstance(p.PropertyType), Nothing), Nothing)
                ElseIf p.PropertyType.IsAssignableFrom(v.GetType()) Then
                    p.SetValue(obj, v, Nothing)
                Else
                    Dim destino = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                    p.SetValue(obj, Convert.ChangeType(v, destino, CultureInfo.InvariantCulture), Nothing)
                End If
            Next
        End Sub

        ''' <summary>A copy of the table sorted by a column (ascending when ascendente), the column's values compared as T.</summary>
        Public Shared Function SortDT(Of T)(dt As DataTable, coluna As String, ascendente As Boolean) As DataTable
            If dt Is Nothing OrElse Not dt.Columns.Contains(coluna) Then Return dt
            Dim chave = Function(r As DataRow) As Object
                            Dim v = r(coluna)
                            If IsDBNull(v) Then Return Nothing
                            Try
                                Return CType(Convert.ChangeType(v, GetType(T), CultureInfo.InvariantCulture), T)
                            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                                Return v.ToString()
                            End Try
                        End Function
            Dim comparador = Comparer(Of Object).Create(Function(a, b)
                                                             If a Is Nothing AndAlso b Is Nothing Then Return 0
                                                             If a Is Nothing Then Return -1
                                                             If b Is Nothing Then Return 1
                                                             If a.GetType() Is b.GetType() AndAlso TypeOf a Is IComparable Then Return DirectCast(a, IComparable).CompareTo(b)
                                                             Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture)
                                                         End Function)
            Dim linhas = dt.Rows.Cast(Of DataRow)()
            Dim ordenadas = If(ascendente, linhas.OrderBy(chave, comparador), linhas.OrderByDescending(chave, comparador)).ToList()
            Dim res = dt.Clone()
            For Each r In ordenadas
                res.ImportRow(r)
            Next
            Return res
        End Function

        ''' <summary>The age in whole years, at the date given, of someone born on nascimento.</summary>
        Public Function CalculaIdade(nascimento As Date, data As Date) As Integer
            If nascimento = Date.MinValue OrElse nascimento > data Then Return 0
            Dim idade = data.Year - nascimento.Year
            If data.Month < nascimento.Month OrElse (data.Month = nascimento.Month AndAlso data.Day < nascimento.Day) Then idade -= 1
            Return idade
        End Function

        Public Function CalculaIdade(nascimento As Date?, data As Date) As Integer
            If Not nascimento.HasValue Then Return 0
            Return CalculaIdade(nascimento.Value, data)
        End Function

        ''' <summary>The name of a type of identity document (table z_tipoidentificacao).</summary>
        Public Function DaTipoIdentificacao(id As Integer) As String
            Return DaTipoIdentificacao(id, False)
        End Function

        ''' <summary>The name, or its abbreviation when abreviatura, of a type of identity document.</summary>
        Public Function DaTipoIdentificacao(id As Integer, abreviatura As Boolean) As String
            Dim dt = Db.Q("SELECT coalesce(abreviatura, '') AS abreviatura, coalesce(designacao, '') AS designacao FROM z_tipoidentificacao WHERE pk_z_tipoidentificacao = @i", "i", id)
            If dt.Rows.Count = 0 Then Return ""
            Return If(abreviatura, Db.Str(dt.Rows(0), "abreviatura"), Db.Str(dt.Rows(0), "designacao"))
        End Function

        ''' <summary>
        ''' The types of identity document: columns PKTipoIdent, Abrev and Designacao; with
        ''' incluiVazio a first row with key 0 and no name.
        ''' </summary>
        Public Function DaTipoIdentificacao(incluiVazio As Boolean) As DataTable
            Dim dt As New DataTable()
            dt.Columns.Add("PKTipoIdent", GetType(Integer))
            dt.Columns.Add("Abrev", GetType(String))
            dt.Columns.Add("Designacao", GetType(String))
            If incluiVazio Then dt.Rows.Add(0, "", "")
            For Each r As DataRow In Db.Q("SELECT pk_z_tipoidentificacao, coalesce(abreviatura, '') AS abreviatura, coalesce(designacao, '') AS designacao FROM z_tipoidentificacao ORDER BY pk_z_tipoidentificacao").Rows
                dt.Rows.Add(Db.I(r, "pk_z_tipoidentificacao"), Db.Str(r, "abreviatura"), Db.Str(r, "designacao"))
            Next
            Return dt
        End Function

        ''' <summary>The official (MISI) code of a parish, e.g. "010203", from its key; "" when unknown.</summary>
        Public Function DaCodFreguesia(idFreguesia As Integer) As String
            Dim o = Db.S("SELECT codigo FROM freguesias_misi WHERE pk_freguesias_misi = @i", "i", idFreguesia)
            Return If(o Is Nothing, "", CStr(o).Trim())
        End Function

        ''' <summary>The key of the parish with the official code given; 0 when none.</summary>
        Public Function DaIDFreguesia(codigo As String) As Integer
            Return Db.Int("SELECT pk_freguesias_misi FROM freguesias_misi WHERE codigo = @c ORDER BY pk_freguesias_misi LIMIT 1", "c", If(codigo, "").Trim())
        End Function

        ''' <summary>The key of the county with the official code given (four digits); 0 when none.</summary>
        Public Function DaIDConcelho(codigo As String) As Integer
            Return Db.Int("SELECT pk_concelhos_misi FROM concelhos_misi WHERE codigo = @c ORDER BY pk_concelhos_misi LIMIT 1", "c", If(codigo, "").Trim())
        End Function

        ''' <summary>The key of the district with the official code given (two digits); 0 when none.</summary>
        Public Function DaIDDistrito(codigo As String) As Integer
            Return Db.Int("SELECT pk_distritos_misi FROM distritos_misi WHERE codigo = @c ORDER BY pk_distritos_misi LIMIT 1", "c", If(codigo, "").Trim())
        End Function

        ''' <summary>The items split into consecutive lists of at most tamanho items each.</summary>
        Public Function GetSplittedList(Of T)(itens As IEnumerable(Of T), tamanho As Integer) As List(Of List(Of T))
            Dim res As New List(Of List(Of T))
            If itens Is Nothing Then Return res
            If tamanho < 1 Then tamanho = 1
            Dim atual As List(Of T) = Nothing
            For Each item In itens
                If atual Is Nothing OrElse atual.Count = tamanho Then
                    atual = New List(Of T)
                    res.Add(atual)
                End If
                atual.Add(item)
            Next
            Return res
        End Function

        ''' <summary>The text without diacritics ("Ação" gives "Acao").</summary>
        Public Function StripAccents(texto As String) As String
            If String.IsNullOrEmpty(texto) Then Return ""
            Dim sb As New StringBuilder()
            For Each c In texto.Normalize(NormalizationForm.FormD)
                If CharUnicodeInfo.GetUnicodeCategory(c) <> UnicodeCategory.NonSpacingMark Then sb.Append(c)
            Next
            Return sb.ToString().Normalize(NormalizationForm.FormC)
        End Function

        ''' <summary>The weekday of a date in Portuguese ("Segunda-feira"; "Seg" when abreviado).</summary>
        Public Shared Function DaDiaSemana(data As Date, Optional abreviado As Boolean = False) As String
            Dim nome = PT.DateTimeFormat.GetDayName(data.DayOfWeek)
            nome = Char.ToUpper(nome(0)) & nome.Substring(1)
            Return If(abreviado, nome.Substring(0, 3), nome)
        End Function

        ''' <summary>True for a date that is given and valid (see EData(Date)).</summary>
        Public Function EData(data As Date?) As Boolean
            Return data.HasValue AndAlso EData(data.Value)
        End Function

        ''' <summary>The weekday numbered 1 (Monday) to 7 (Sunday), in Portuguese.</summary>
        Public Shared Function DaDiaSemana(diaSemana As Integer) As String
            If diaSemana < 1 OrElse diaSemana > 7 Then Return ""
            Dim nome = PT.DateTimeFormat.GetDayName(CType(diaSemana Mod 7, DayOfWeek))
            Return Char.ToUpper(nome(0)) & nome.Substring(1)
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class UtilService

        ''' <summary>A subject's abbreviation without its spaces ("L Port" gives "LPort").</summary>
        Public Shared Function RemoveEspacosDisciplina(abreviatura As String) As String
            If abreviatura Is Nothing Then Return ""
            Return abreviatura.Replace(" ", "").Replace(ChrW(160), "")
        End Function

        ''' <summary>
        ''' The name of an option group of subjects (table grupoopcaodisciplinar) listing the
        ''' abbreviations of its subjects when comDisciplinas, e.g. "Opção 1 (EV/ET)"; "" for key 0.
        ''' </summary>
        Public Shared Function ConstroiGrupoOpcaoDisciplinar(pkGrupo As Integer, comDisciplinas As Boolean) As String
            If pkGrupo = 0 Then Return ""
            Dim nome = CStr(If(Db.S("SELECT designacao FROM grupoopcaodisciplinar WHERE pk_grupoopcaodisciplinar = @g", "g", pkGrupo), ""))
            If Not comDisciplinas Then Return nome
            Dim discs = Db.Q("SELECT DISTINCT coalesce(nullif(d.nomereduzido, ''), d.nomeextenso) AS n FROM matrizcurricular mc JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                             "WHERE mc.fk_grupoopcaodisciplinar = @g ORDER BY 1", "g", pkGrupo).Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "n")).ToList()
            If discs.Count = 0 Then Return nome
            Return (nome & " (" & String.Join("/", discs) & ")").Trim()
        End Function

        ''' <summary>The enrolments given, by key.</summary>
        Public Shared Function HashMatricula(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALENSINOBASICO.Matricula)
            Dim dc As New Dictionary(Of Integer, InovarDal.DALENSINOBASICO.Matricula)
            For Each pk In Db.Ints("SELECT pk_matricula FROM matricula WHERE pk_matricula = ANY(@p)", "p", Db.Arr(pks))
                dc(pk) = New InovarDal.DALENSINOBASICO.Matricula(pk)
            Next
            Return dc
        End Function

        Public Shared Function HashMatricula(Of T)(pks As IEnumerable(Of T)) As Dictionary(Of Integer, InovarDal.DALENSINOBASICO.Matricula)
            Return HashMatricula(pks.Select(Function(x) CInt(CObj(x))))
        End Function

        ''' <summary>The guardians given, by key.</summary>
        Public Shared Function HashEncEdc(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALIDENT.EncarregadoEducacao)
            Dim dc As New Dictionary(Of Integer, InovarDal.DALIDENT.EncarregadoEducacao)
            For Each pk In Db.Ints("SELECT pk_encarregadoeducacao FROM encarregadoeducacao WHERE pk_encarregadoeducacao = ANY(@p)", "p", Db.Arr(pks))
                dc(pk) = New InovarDal.DALIDENT.EncarregadoEducacao(pk)
            Next
            Return dc
        End Function

        Public Shared Function HashEncEdc(Of T)(pks As IEnumerable(Of T)) As Dictionary(Of Integer, InovarDal.DALIDENT.EncarregadoEducacao)
            Return HashEncEdc(pks.Where(Function(x) x IsNot Nothing).Select(Function(x) CInt(CObj(x))))
        End Function

        ''' <summary>The classes given, by key.</summary>
        Public Shared Function HashTurma(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALENSINOBASICO.Turma)
            Dim dc As New Dictionary(Of Integer, InovarDal.DALENSINOBASICO.Turma)
            For Each pk In Db.Ints("SELECT pk_turma FROM turma WHERE pk_turma = ANY(@p)", "p", Db.Arr(pks))
                dc(pk) = New InovarDal.DALENSINOBASICO.Turma(pk)
            Next
            Return dc
        End Function

        ''' <summary>The school years (grades) given, by key.</summary>
        Public Shared Function HashNomeAnoEscolar(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALIDENT.NomeAnoEscolar)
            Dim dc As New Dictionary(Of Integer, InovarDal.DALIDENT.NomeAnoEscolar)
            For Each pk In Db.Ints("SELECT pk_nomeanoescolar FROM nomeanoescolar WHERE pk_nomeanoescolar = ANY(@p)", "p", Db.Arr(pks))
                dc(pk) = New InovarDal.DALIDENT.NomeAnoEscolar(pk)
            Next
            Return dc
        End Function

        ''' <summary>The subjects given, by key.</summary>
        Public Shared Function HashDisciplinas(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALENSINOBASICO.Disciplina)
            Dim dc As New Dictionary(Of Integer, InovarDal.DALENSINOBASICO.Disciplina)
            For Each pk In Db.Ints("SELECT pk_disciplina FROM disciplina WHERE pk_disciplina = ANY(@p)", "p", Db.Arr(pks))
                dc(pk) = New InovarDal.DALENSINOBASICO.Disciplina(pk)
            Next
            Return dc
        End Function

        ''' <summary>The minimum number of hours a day of the school's configuration (configuracao.numerohorasminimodia).</summary>
        Public Function DaNumeroHorasMinimoDia() As Integer
            Return Db.Int("SELECT coalesce(numerohorasminimodia, 0) FROM configuracao ORDER BY pk_configuracao LIMIT 1")
        End Function

    End Class

End Namespace
