Namespace InovarProfissionalDAL.DAL

    Partial Public Class UtilService

        ''' <summary>
        ''' Indexed by the value itself, so entries 0 to 19 cover every number below twenty, the
        ''' irregular teens included.
        ''' </summary>
        Private Shared ReadOnly Unidades As String() = {"zero", "um", "dois", "três", "quatro", "cinco", "seis", "sete", "oito", "nove", "dez",
            "onze", "doze", "treze", "catorze", "quinze", "dezasseis", "dezassete", "dezoito", "dezanove"}
        ''' <summary>
        ''' Indexed by the tens digit; entries 0 and 1 stay empty because numbers below twenty never
        ''' reach this table.
        ''' </summary>
        Private Shared ReadOnly Dezenas As String() = {"", "", "vinte", "trinta", "quarenta", "cinquenta", "sessenta", "setenta", "oitenta", "noventa"}
        ''' <summary>
        ''' Indexed by the hundreds digit; entry 1 is "cento", which needs something after it, so an
        ''' exact 100 is caught earlier as "cem".
        ''' </summary>
        Private Shared ReadOnly Centenas As String() = {"", "cento", "duzentos", "trezentos", "quatrocentos", "quinhentos", "seiscentos", "setecentos", "oitocentos", "novecentos"}

        ''' <summary>A whole number (0 to 999999) written in Portuguese words: 14 gives "catorze".</summary>
        Public Function PorExtenso2(numero As Integer) As String
            ' Negative values are written as their absolute value after "menos": -14 gives "menos
            ' catorze".
            If numero < 0 Then Return "menos " & PorExtenso2(-numero)
            If numero < 20 Then Return Unidades(numero)
            If numero < 100 Then
                ' Tens and units are joined with " e ", and round tens drop the unit: 21 gives
                ' "vinte e um", 30 gives "trinta".
                Return Dezenas(numero \ 10) & If(numero Mod 10 = 0, "", " e " & Unidades(numero Mod 10))
            End If
            If numero = 100 Then Return "cem"
            If numero < 1000 Then
                ' The part below 100 is written recursively after " e ": 150 gives "cento e
                ' cinquenta", 300 gives "trezentos".
                Return Centenas(numero \ 100) & If(numero Mod 100 = 0, "", " e " & PorExtenso2(numero Mod 100))
            End If
            If numero < 1000000 Then
                Dim milhares = numero \ 1000, resto = numero Mod 1000
                ' One thousand is plain "mil", not "um mil"; other counts recurse, so 100000 gives
                ' "cem mil".
                Dim txt = If(milhares = 1, "mil", PorExtenso2(milhares) & " mil")
                If resto = 0 Then Return txt
                ' The joining " e " appears only when the remainder is below 100 or a round
                ' hundred: 1050 gives "mil e cinquenta", 1200 gives "mil e duzentos", but 1250
                ' gives "mil duzentos e cinquenta".
                Return txt & If(resto < 100 OrElse resto Mod 100 = 0, " e ", " ") & PorExtenso2(resto)
            End If
            ' From one million up, the digits are returned unchanged.
            Return numero.ToString()
        End Function

        ''' <summary>The kind of identity document (table z_tipoidentificacao): designation, or abbreviation when abreviatura.</summary>
        Public Function DaTipoIdentificacao(idTipo As Integer, abreviatura As Boolean) As String
            ' Only the column name is concatenated, and it is one of two fixed literals; the key
            ' is passed as the parameter @t.
            Return PStr("SELECT " & If(abreviatura, "abreviatura", "designacao") & " FROM z_tipoidentificacao WHERE pk_z_tipoidentificacao = @t", "t", idTipo)
        End Function

        ''' <summary>The name of a month in Portuguese ("Janeiro"); abbreviated to three letters, in lower case when pedidos.</summary>
        Public Shared Function DaNomeMes(mes As Integer, abreviado As Boolean, minusculas As Boolean) As String
            If mes < 1 OrElse mes > 12 Then Return ""
            ' The name comes from the pt-PT culture rather than the current one, so the result is
            ' the same whatever culture the process runs under.
            Dim nome = New Globalization.CultureInfo("pt-PT").DateTimeFormat.GetMonthName(mes)
            If abreviado Then nome = nome.Substring(0, 3)
            ' Either lower-cases the whole name or upper-cases only its first letter, leaving the
            ' rest as the culture gave it.
            Return If(minusculas, nome.ToLowerInvariant(), Char.ToUpper(nome(0)) & nome.Substring(1))
        End Function

        ''' <summary>A value rounded half away from zero to the decimals given (13.445 to 2 gives 13.45).</summary>
        Public Shared Function Arredonda(valor As Double, casas As Integer) As Double
            ' Converting to Decimal first rounds on decimal digits instead of the binary value:
            ' the double 13.445 is stored just below 13.445, so rounding it directly would give
            ' 13.44, while the Decimal gives 13.45.
            Return Math.Round(CDec(valor), casas, MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>The ministry code of a parish (table freguesias_misi) by key.</summary>
        Public Function DaCodFreguesia(idFreguesia As Integer) As String
            Return PStr("SELECT codigo FROM freguesias_misi WHERE pk_freguesias_misi = @f", "f", idFreguesia)
        End Function

        Public Function DaIDFreguesia(codigo As String) As Integer
            ' A null code is sent as an empty string, so the parameter always has a value.
            Return PInt("SELECT pk_freguesias_misi FROM freguesias_misi WHERE codigo = @c", "c", If(codigo, ""))
        End Function

        Public Function DaIDConcelho(codigo As String) As Integer
            Return PInt("SELECT pk_concelhos_misi FROM concelhos_misi WHERE codigo = @c", "c", If(codigo, ""))
        End Function

        ''' <summary>A postal code (table codigopostal) as "cp4-cp3#locality#" (three parts); "##" when unknown.</summary>
        Public Function DaDadosCodigoPostal(idCodigoPostal As Integer) As String
            Dim dt = PQ("SELECT cp4, cp3, localidade FROM codigopostal WHERE pk_codigopostal = @c", "c", idCodigoPostal)
            ' An unknown key still gives both separators, so splitting on # yields three empty
            ' parts.
            If dt.Rows.Count = 0 Then Return "##"
            Dim r = dt.Rows(0)
            ' The dash and cp3 appear only when cp3 is filled: 4700, 123 and locality L give
            ' "4700-123#L#", and an empty cp3 gives "4700#L#".
            Return RS(r, "cp4") & If(RS(r, "cp3") <> "", "-" & RS(r, "cp3"), "") & "#" & RS(r, "localidade") & "#"
        End Function

        ''' <summary>The length of a lesson in hours for the school year of the class (from the table ConstroiValorFormulaParaMinutosTempoLectivo gives), or valorSeNaoHouver.</summary>
        Public Function DaValorFormulaParaMinutosTempoLectivo(idTurma As Integer, formulas As Dictionary(Of Integer, Double), valorSeNaoHouver As Double) As Double
            ' The class is first resolved to its school year, which is the key looked up in
            ' formulas.
            Dim ano = PInt("SELECT anolectivo FROM turma WHERE pk_turma = @t", "t", idTurma)
            Dim v As Double
            ' A null dictionary and a year with no entry both fall back to valorSeNaoHouver.
            If formulas IsNot Nothing AndAlso formulas.TryGetValue(ano, v) Then Return v
            Return valorSeNaoHouver
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class UtilService

        Public Function ByteArrayToStream(bytes As Byte()) As IO.Stream
            ' A null array gives an empty, readable stream instead of an exception.
            Return New IO.MemoryStream(If(bytes, New Byte() {}))
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class UtilService

        ''' <summary>The non-teaching activities given, by key (DAL records).</summary>
        Public Shared Function HashActividadesNaoLectiva(ids As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALENSINOBASICO.ActividadesNaoLectiva)
            Dim dc As New Dictionary(Of Integer, InovarDal.DALENSINOBASICO.ActividadesNaoLectiva)
            ' Duplicate keys are dropped so each record is constructed once; an empty input gives
            ' an empty dictionary.
            For Each id In ids.Distinct()
                dc(id) = New InovarDal.DALENSINOBASICO.ActividadesNaoLectiva(id)
            Next
            Return dc
        End Function

        ''' <summary>The professional classes given, by key (DAL records).</summary>
        Public Shared Function HashTurmaProfissional(ids As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarProfissionalDAL.DAL.Turma)
            Dim dc As New Dictionary(Of Integer, InovarProfissionalDAL.DAL.Turma)
            ' One Turma record per distinct key, as above.
            For Each id In ids.Distinct()
                dc(id) = New InovarProfissionalDAL.DAL.Turma(id)
            Next
            Return dc
        End Function

        ''' <summary>The identity records of the teachers given, by key.</summary>
        Public Shared Function DaIdentProfs(ids As IEnumerable(Of Integer)) As Dictionary(Of Integer, InovarDal.DALIDENT.Professor)
            Dim dc As New Dictionary(Of Integer, InovarDal.DALIDENT.Professor)
            ' One Professor record per distinct key, as above.
            For Each id In ids.Distinct()
                dc(id) = New InovarDal.DALIDENT.Professor(id)
            Next
            Return dc
        End Function

    End Class

End Namespace
