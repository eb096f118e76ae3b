Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports InovarServices.DALDTOs

Namespace InovarServices.GLOBAL_

    ''' <summary>Shared helpers of every application: dates, names, postal codes, PDF merging.</summary>
    Partial Public Class UtilService

        Private Shared ReadOnly PT As New CultureInfo("pt-PT")

#Region "Datas"

        ''' <summary>Reads a date written in the given format (e.g. "dd/MM/yyyy"); Nothing when it does not fit.</summary>
        Public Shared Function CDateMinhaNullable(data As String, formato As String) As Date?
            If String.IsNullOrWhiteSpace(data) Then Return Nothing
            Dim d As Date
            If Date.TryParseExact(data.Trim(), formato, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
            If Date.TryParse(data.Trim(), PT, DateTimeStyles.None, d) Then Return d
            Return Nothing
        End Function

        ''' <summary>As CDateMinhaNullable; a text that is no date gives Date.MinValue.</summary>
        Public Shared Function CDateMinha(data As String, formato As String) As DateTime
            Return If(CDateMinhaNullable(data, formato), Date.MinValue)
        End Function

        Public Function DaNomeMes(mes As Integer, Optional abreviatura As Boolean = False) As String
            If mes < 1 OrElse mes > 12 Then Return ""
            Dim nome = PT.DateTimeFormat.GetMonthName(mes)
            nome = Char.ToUpper(nome(0)) & nome.Substring(1)
            Return If(abreviatura, nome.Substring(0, 3), nome)
        End Function

        ''' <summary>The months of a school year, September to August: columns PK_Mes, Mes and MesReduzido ("set", "out", ...).</summary>
        Public Function DaTabelaMesesLectivos() As DataTable
            Dim dt As New DataTable()
            dt.Columns.Add("PK_Mes", GetType(Integer))
            dt.Columns.Add("Mes", GetType(String))
            dt.Columns.Add("MesReduzido", GetType(String))
            For Each m In {9, 10, 11, 12, 1, 2, 3, 4, 5, 6, 7, 8}
                dt.Rows.Add(m, DaNomeMes(m), DaNomeMes(m, True).ToLowerInvariant())
            Next
            Return dt
        End Function

        Public Function EData(data As String) As Boolean
            If String.IsNullOrWhiteSpace(data) Then Return False
            Dim d As Date
            Return Date.TryParseExact(data.Trim(), {"dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "yyyy-MM-dd"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) _
                AndAlso d.Year >= 1753
        End Function

        Public Function EData(data As Date) As Boolean
            Return data.Year >= 1753 AndAlso data <> Date.MaxValue
        End Function

        ''' <summary>True for a time "HH:mm" (or "H:mm"); the text is normalised to "HH:mm".</summary>
        Public Function EHora(ByRef hora As String) As Boolean
            If String.IsNullOrWhiteSpace(hora) Then Return False
            Dim m = Regex.Match(hora.Trim(), "^(\d{1,2})[:hH.](\d{2})$")
            If Not m.Success Then Return False
            Dim h = CInt(m.Groups(1).Value), mi = CInt(m.Groups(2).Value)
            If h > 23 OrElse mi > 59 Then Return False
            hora = h.ToString("00") & ":" & mi.ToString("00")
            Return True
        End Function

        ''' <summary>The day of data at the time "HH:mm" of hora.</summary>
        Public Function ToDate(data As Date, hora As String) As Date
            Dim h As String = hora
            If Not EHora(h) Then Return data.Date
            Dim p = h.Split(":"c)
            Return data.Date.AddHours(CInt(p(0))).AddMinutes(CInt(p(1)))
        End Function

#End Region

#Region "Valores"

        Public Function Empty(value As Object) As Boolean
            Return value Is Nothing OrElse IsDBNull(value) OrElse (TypeOf value Is String AndAlso CStr(value) = "")
        End Function

        ''' <summary>As Empty, also for blank text, zero numbers and unset dates.</summary>
        Public Function EmptyExtended(value As Object) As Boolean
            If Empty(value) Then Return True
            If TypeOf value Is String Then Return String.IsNullOrWhiteSpace(CStr(value))
            If TypeOf value Is Date Then Return CDate(value) = Date.MinValue
            If IsNumeric(value) Then Return CDbl(value) = 0
            Return False
        End Function

        Public Function TryGetValue(Of T)(value As Object, valorPorOmissao As T) As T
            If Empty(value) Then Return valorPorOmissao
            Try
                Return CType(Convert.ChangeType(value, GetType(T), CultureInfo.InvariantCulture), T)
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                Return valorPorOmissao
            End Try
        End Function

        ''' <summary>"(1,2,3)" for a SQL IN of integer keys; "(0)" when there are none.</summary>
        Public Shared Function BuildIN(valores As IEnumerable(Of Integer)) As String
            Dim l = If(valores, Enumerable.Empty(Of Integer)()).Distinct().ToList()
            If l.Count = 0 Then Return "(0)"
            Return "(" & String.Join(",", l.Select(Function(x) x.ToString(CultureInfo.InvariantCulture))) & ")"
        End Function

        Public Shared Function BuildIN(valores As IEnumerable(Of Object)) As String
            Return BuildIN(If(valores, Enumerable.Empty(Of Object)()).Where(Function(x) x IsNot Nothing AndAlso Not IsDBNull(x)).Select(Function(x) CInt(x)))
        End Function

        ''' <summary>The check digit of a Portuguese identity card number (modulo 11).</summary>
        Public Function DaDigitoBI(bi As String) As Integer
            Dim digitos = New String(If(bi, "").Trim().Where(Function(c) Char.IsDigit(c)).ToArray())
            Dim soma As Integer = 0
            Dim peso As Integer = digitos.Length + 1
            For Each c In digitos
                soma += (AscW(c) - AscW("0"c)) * peso
                peso -= 1
            Next
            Dim resto = soma Mod 11
            Dim digito = If(resto <= 1, 0, 11 - resto)
            Return digito
        End Function

        Public Function EmailValido(email As String) As Boolean
            If String.IsNullOrWhiteSpace(email) Then Return False
            Return Regex.IsMatch(email.Trim(), "^[^@\s;,]+@[^@\s;,]+\.[^@\s;,]{2,}$")
        End Function

        ''' <summary>A Portuguese mobile number: 9 digits starting with 9 (an optional +351/00351 in front).</summary>
        Public Shared Function IsCellPhoneNumber(numero As String) As Boolean
            If String.IsNullOrWhiteSpace(numero) Then Return False
            Dim n = Regex.Replace(numero, "[\s\-]", "")
            n = Regex.Replace(n, "^(\+351|00351)", "")
            Return Regex.IsMatch(n, "^9[1236]\d{7}$")
        End Function

#End Region

#Region "Nomes"

        ''' <summary>First and last name of a full name, each word capitalised: "ANA MARIA SILVA" gives "Ana Silva".</summary>
        Public Function ReduzNomeEColocaPriLetraMaiuscula(nome As String) As String
            If String.IsNullOrWhiteSpace(nome) Then Return ""
            Dim partes = nome.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim reduzido = If(partes.Length > 1, partes(0) & " " & partes(partes.Length - 1), partes(0))
            Return PT.TextInfo.ToTitleCase(reduzido.ToLower(PT))
        End Function

#End Region

#Region "Codigos postais"

        ''' <summary>The postal code of key id (table codigopostal); an empty one when not found.</summary>
        Public Function DaDadosCodigoPostal(id As Integer) As DTOCodigoPostal
            Dim dto As New DTOCodigoPostal With {.Id = 0, .CP4 = "", .CP3 = "", .Localidade = ""}
            Dim dt = Db.Q("SELECT pk_codigopostal, cp4, cp3, localidade FROM codigopostal WHERE pk_codigopostal = @id", "id", id)
            If dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                dto.Id = Db.I(r, "pk_codigopostal")
                dto.CP4 = Db.Str(r, "cp4")
                dto.CP3 = Db.Str(r, "cp3")
                dto.Localidade = Db.Str(r, "localidade")
            End If
            Return dto
        End Function

        ''' <summary>
        ''' The first postal code matching the parts given (blank parts match anything): Id, CP4,
        ''' CP3, Localidade; an empty list when none matches.
        ''' </summary>
        Public Function ValidaCodigoPostal(cp4 As String, cp3 As String, localidade As String) As List(Of String)
            Dim l As New List(Of String)
            If String.IsNullOrWhiteSpace(cp4) Then Return l
            Dim dt = Db.Q("SELECT pk_codigopostal, cp4, cp3, localidade FROM codigopostal " &
                          "WHERE cp4 = @cp4 AND (@cp3 = '' OR cp3 = @cp3) AND (@loc = '' OR upper(localidade) = upper(@loc)) " &
                          "ORDER BY cp3, localidade LIMIT 1",
                          "cp4", cp4.Trim(), "cp3", If(cp3, "").Trim(), "loc", If(localidade, "").Trim())
            If dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                l.Add(Db.I(r, "pk_codigopostal").ToString())
                l.Add(Db.Str(r, "cp4"))
                l.Add(Db.Str(r, "cp3"))
                l.Add(Db.Str(r, "localidade"))
            End If
            Return l
        End Function

        ''' <summary>A postal code must be four digits and three digits.</summary>
        Public Function ValidaFormatoCodigoPostal(cp4 As String, cp3 As String) As ValidationResult
            If Not Regex.IsMatch(If(cp4, "").Trim(), "^\d{4}$") Then Return ValidationResult.NotValidResult("O código postal deve ter 4 algarismos na primeira parte.")
            If Not Regex.IsMatch(If(cp3, "").Trim(), "^\d{3}$") Then Return ValidationResult.NotValidResult("O código postal deve ter 3 algarismos na segunda parte.")
            Return ValidationResult.ValidResult()
        End Function

#End Region

#Region "PDF"

        ''' <summary>
        ''' One PDF with the pages of every PDF given, in order. With folhaEmBrancoParaSeparar a blank
        ''' page is put after each document (only between documents unless incluiNoFim).
        ''' </summary>
        Public Shared Function JuntarVariosPDFsNumSo(listaPDFs As IEnumerable(Of Stream), folhaEmBrancoParaSeparar As Boolean, incluiNoFim As Boolean) As Byte()
            Dim docs = If(listaPDFs, Enumerable.Empty(Of Stream)()).Where(Function(s) s IsNot Nothing).ToList()
            Using destino As New PdfSharp.Pdf.PdfDocument()
                For i As Integer = 0 To docs.Count - 1
                    Dim s = docs(i)
                    If s.CanSeek Then s.Position = 0
                    Using origem = PdfSharp.Pdf.IO.PdfReader.Open(s, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                        For Each pagina As PdfSharp.Pdf.PdfPage In origem.Pages
                            destino.AddPage(pagina)
                        Next
                    End Using
                    If folhaEmBrancoParaSeparar AndAlso (incluiNoFim OrElse i < docs.Count - 1) Then
                        Dim ultima = destino.Pages(destino.PageCount - 1)
                        Dim branca = destino.AddPage()
                        branca.Width = ultima.Width
                        branca.Height = ultima.Height
                    End If
                Next
                Using ms As New MemoryStream()
                    If destino.PageCount = 0 Then destino.AddPage()
                    destino.Save(ms, False)
                    Return ms.ToArray()
                End Using
            End Using
        End Function

#End Region

    End Class

End Namespace
