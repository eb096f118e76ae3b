' A grab bag of shared helpers for a Visual WebGUI school application. It validates and converts
' dates, times, numbers and identity numbers, builds URLs and physical paths from the current HTTP
' request, fills combo boxes from service data, sorts student lists by school configuration, and
' formats text and file sizes. Most members are stateless wrappers that read the session or
' application helpers, or delegate to the InovarServices UtilService classes. The one shared
' mutable state is the OSInfo cache. Validators that take a MostraMensagem flag show a warning
' through MyMsg.W and return False on the first failed rule, so later rules are not checked.
Imports InovarDestaques
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarMais.Core
Imports InovarMais.Core.Web
Imports InovarMais.Core.Exceptions
Imports InovarMais.Core.Extensions
Imports InovarServices.CrystalReportsExtensions
Imports System.IO

Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports System.Configuration
Imports DALIDENT = InovarDal.DALIDENT
Imports Profissional = InovarProfissionalDAL.DAL

Public Class Utils
    
    ''' <summary>
    ''' Fallback limit used by TruncaTextoParaChrome whenever the caller's tamanhoMaximo falls
    ''' outside the range it accepts.
    ''' </summary>
    Public Const LimiteTamanhoTextoChrome As Integer = 2000

#Region "Ficheiros - Tratamento de Strings"

    ''' <summary>
    ''' Carrega o conteudo de um ficheiro embutido
    ''' </summary>
    Public Shared Function LoadEmbeddedText(ByVal resourceName As String, ByVal Encod As System.Text.Encoding) As String
        ' GetCallingAssembly means the resource is looked up in the assembly of the method that
        ' called this one, not in the assembly holding Utils, so resourceName must carry that
        ' caller's default namespace prefix.
        Using stream = System.Reflection.Assembly.GetCallingAssembly().GetManifestResourceStream(resourceName)
            ' A missing resource yields an empty string instead of an exception, so callers cannot
            ' tell "absent" from "empty file".
            If stream Is Nothing Then
                Return ""
            End If

            Using reader = New IO.StreamReader(stream, Encod)
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Process-wide cache for GetOSInfo, shared by every request in the application domain; it
    ''' stays empty until a WMI query succeeds.
    ''' </summary>
    Private Shared OSInfo As String = ""

    ''' <summary>
    ''' Encodes the text with Encoding.Default (the machine's ANSI code page) into a scratch stream,
    ''' then copies it into the stream that is returned. After CopyTo the returned stream's Position
    ''' equals its Length, so a caller must set Position back to 0 before reading it.
    ''' </summary>
    Public Shared Function WriteToStream(content As String) As System.IO.MemoryStream
        Dim res As New System.IO.MemoryStream()
        Using ms = New MemoryStream()
            ' Flush is required before rewinding; otherwise the writer's buffer may not yet be in
            ' ms and the copy would be short.
            Using sw As New StreamWriter(ms, System.Text.Encoding.Default)
                sw.Write(content)
                sw.Flush()
                ms.Position = 0
                ms.CopyTo(res)
            End Using
            Return res
        End Using
    End Function

    ''' <summary>
    ''' Same as WriteToStream, but each item is followed by the writer's default newline, so three
    ''' lines produce three line terminators including a trailing one; an empty sequence gives a
    ''' zero-length stream.
    ''' </summary>
    Public Shared Function WriteLinesToStream(content As IEnumerable(Of String)) As System.IO.MemoryStream
        Dim res As New System.IO.MemoryStream()
        Using ms = New MemoryStream()
            Using sw As New StreamWriter(ms, System.Text.Encoding.Default)
                For Each line As String In content
                    sw.WriteLine(line)
                Next
                sw.Flush()
                ms.Position = 0
                ms.CopyTo(res)
            End Using
            Return res
        End Using
    End Function

#End Region

#Region "DataBases - Tratamento de Campos"

    ''' <summary>
    ''' Maps a database DBNull to the supplied default; any other value, including Nothing, is
    ''' returned unchanged. The declared String return means both branches go through VB's implicit
    ''' conversion to String.
    ''' </summary>
    Public Shared Function VerificaCampoNuloVemDaBaseDados(ByVal Valor As Object, ByVal ValorPorDefeito As Object) As String
        If Valor Is DBNull.Value Then
            Return ValorPorDefeito
        Else
            Return Valor
        End If

    End Function

#End Region

#Region "DataBases - Tratamento de Enums"

    ''' <summary>
    ''' Counts the names declared by the enum's type, so aliases that share a value each count once;
    ''' the value of e itself is ignored.
    ''' </summary>
    Public Shared Function EnumItemCount(ByVal e As [Enum]) As Integer
        Dim a As [Array] = System.Enum.GetNames(e.GetType())
        Return a.Length
    End Function

#End Region

#Region "Controles - Tratamento de Imagens"

    ''' <summary>
    ''' Cria uma Imagem BMP Branca, em Formato de ImageArray
    ''' </summary>
    ''' <returns>Imagem Branca</returns>
    ''' <remarks>
    ''' Função criada para ser usada quando obrigar o preenchimento da imagem numa Tab Caracterização, 
    ''' pois usando o contexto de 
    ''' Gizmox.WebGUI.Forms.Control myTab.  Myctrl.Context.SaveAsBmpInByteArray(myctrl.Image, bool), 
    ''' a imagem NULL não é permitida.
    ''' </remarks>
    Public Shared Function GetWhiteBMP() As System.Drawing.Image
        ' The 20x20 bitmap is owned by the caller, who must dispose it. GetWhiteBMPInByteArray
        ' does this with a Using block.
        Dim res As Drawing.Image
        res = New Drawing.Bitmap(20, 20, Drawing.Imaging.PixelFormat.Format16bppRgb555)
        ' The Graphics object is disposed before returning so the bitmap is not left locked for
        ' drawing.
        Using g As Drawing.Graphics = Drawing.Graphics.FromImage(res)
            g.FillRectangle(Drawing.Brushes.White, 0, 0, 20, 20)
        End Using
        Return res
    End Function

    ''' <summary>
    ''' Cria uma Imagem BMP Branca, em Formato de ByteArray
    ''' </summary>
    ''' <returns>Imagem Branca</returns>
    ''' <remarks>Converte GetWhiteBMP para ByteArray</remarks>
    Public Shared Function GetWhiteBMPInByteArray() As Byte()
        ' ImageConverter serialises the image to a byte array. The temporary image is disposed
        ' once the bytes are produced, so only the array escapes.
        Dim conv As New System.Drawing.ImageConverter
        Using img As System.Drawing.Image = GetWhiteBMP()
            Return CType(conv.ConvertTo(img, GetType(Byte())), Byte())
        End Using
    End Function

#End Region

#Region "Datas - Tratamento de Datas"

    ''' <summary>
    ''' Valida os formatos de datas introduzidos nas caixas
    ''' </summary>
    ''' <param name="NomeData">Nome a colocar na mensagem, caso seja necessário.</param>
    ''' <param name="Valor">valor da Caixa</param>
    ''' <returns>boolean</returns>
    Public Shared Function ValidaDatasCaixas(NomeData As String, Valor As String, MostraMensagem As Boolean) As Boolean

        ' Every Exit Function below leaves the function's implicit return value at the Boolean
        ' default False; only reaching the end returns True.
        Dim TudoOK As Boolean = False

        ' Blank input counts as valid. This covers whitespace-only text and the two masked-box
        ' empty patterns, with and without the trailing year spaces, so optional date fields pass.
        If Trim(Valor) <> "" And Valor <> "  -  -" And Valor <> "  -  -    " Then

            ' A full dd-mm-aaaa value is 10 characters. Anything shorter after trimming is
            ' rejected before the fixed-position slicing below.
            If Len(Trim(Valor)) < 10 Then
                If MostraMensagem Then
                    MyMsg.W("Validação de Dados",
                          "A data inserida para '" & NomeData & "' é inválida !" & ControlChars.NewLine _
                          & "Formato da data : dd-mm-aaaa .")
                End If

                Exit Function
            End If

            Dim Dia As String
            Dim Mes As String
            Dim Ano As String

            ' Fixed positions assume dd-mm-aaaa: day is characters 1-2, month 4-5 (trimmed), year
            ' 7-10. A value with 13 in the month slot passes the year check and then stops at the
            ' month check.
            Dia = Mid(Valor, 1, 2)
            Mes = Trim(Mid(Valor, 4, 2))
            Ano = Mid(Valor, 7, 4)

            If IsNumeric(Ano) = True Then
                ' Years before 1800 are rejected even if otherwise numeric.
                If CInt(Ano) < 1800 Then
                    If MostraMensagem Then
                        MyMsg.W("Validação de Dados",
                              "O Ano inserida para '" & NomeData & "' é inválido.")
                    End If

                    Exit Function
                End If
            Else
                If MostraMensagem Then
                    MyMsg.W("Validação de Dados",
                          "O Ano inserida para '" & NomeData & "' é inválido.")
                End If

                Exit Function
            End If

            If IsNumeric(Mes) = True Then
                ' The month must still be two characters after trimming, so a masked " 3" fails,
                ' and it may not exceed 12.
                If Len(Mes) < 2 Or CInt(Mes) > 12 Then
                    If MostraMensagem Then
                        MyMsg.W("Validação de Dados",
                              "A data inserida para '" & NomeData & "' é inválida !" & ControlChars.NewLine _
                              & "Formato da data : dd-mm-aaaa .")
                    End If

                    Exit Function
                End If
            Else
                If MostraMensagem Then
                    MyMsg.W("Validação de Dados",
                          "A data inserida para '" & NomeData & "' é inválida !" & ControlChars.NewLine _
                          & "Formato da data : dd-mm-aaaa .")
                End If

                Exit Function
            End If

            ' Final check rebuilds the value as day-month-year and passes it through CDateMinha,
            ' which handles both Portuguese and American operating-system date settings.
            If IsDate(CDateMinha(Dia & "-" & Mes & "-" & Ano)) = False Then
                If MostraMensagem Then
                    MyMsg.W("Validação de Dados",
                          "A data inserida para '" & NomeData & "' é inválida !" & ControlChars.NewLine _
                          & "Formato da data : dd-mm-aaaa .")
                End If

                Exit Function
            End If
        End If

        TudoOK = True
        Return TudoOK

    End Function

    ''' <summary>
    ''' Same rules as the string overload, read from the masked box text. The initial blank test
    ''' compares Caixa.Text untrimmed. When a message is shown and the box is visible, focus is
    ''' moved back to it so the user can correct the value.
    ''' </summary>
    Public Shared Function ValidaDatasCaixas(NomeData As String, Caixa As MaskedTextBox, MostraMensagem As Boolean) As Boolean

        Dim TudoOK As Boolean = False

        If Caixa.Text <> "" And Caixa.Text <> "  -  -" And Caixa.Text <> "  -  -    " Then

            If Len(Trim(Caixa.Text)) < 10 Then
                If MostraMensagem Then
                    MyMsg.W("Validação de Dados",
                          "A data inserida para '" & NomeData & "' é inválida !" & ControlChars.NewLine _
                          & "Formato da data : dd-mm-aaaa .")

                    If Caixa.Visible = True Then
                        Caixa.Focus()
                    End If
                End If

                Exit Function
            End If

            Dim Dia As String
            Dim Mes As String
            Dim Ano As String

            Dia = Mid(Caixa.Text, 1, 2)
            Mes = Trim(Mid(Caixa.Text, 4, 2))
            Ano = Mid(Caixa.Text, 7, 4)

            If IsNumeric(Ano) = True Then
                If CInt(Ano) < 1800 Then
                    If MostraMensagem Then
                        MyMsg.W("Validação de Dados",
                              "O Ano inserida para '" & NomeData & "' é inválido.")
                        If Caixa.Visible = True Then
                            Caixa.Focus()
                        End If
                    End If

                    Exit Function
                End If
            Else
                If MostraMensagem Then
                    MyMsg.W("Validação de Dados",
                          "O Ano inserida para '" & NomeData & "' é inválido.")
                    If Caixa.Visible = True Then
                        Caixa.Focus()
                    End If
                End If

                Exit Function
            End If

            If IsNumeric(Mes) = True Then
                If Len(Mes) < 2 Or CInt(Mes) > 12 Then
                    If MostraMensagem Then
                        MyMsg.W("Validação de Dados",
                              "A data inserida para '" & NomeData & "' é inválida !" & ControlChars.NewLine _
                              & "Formato da data : dd-mm-aaaa .")

                        If Caixa.Visible = True Then
                            Caixa.Focus()
                        End If
                    End If

                    Exit Function
                End If
            Else
                If MostraMensagem Then
                    MyMsg.W("Validação de Dados",
                          "A data inserida para '" & NomeData & "' é inválida !" & ControlChars.NewLine _
                          & "Formato da data : dd-mm-aaaa .")

                    If Caixa.Visible = True Then
                        Caixa.Focus()
                    End If
                End If

                Exit Function
            End If

            If IsDate(CDateMinha(Dia & "-" & Mes & "-" & Ano)) = False Then
                If MostraMensagem Then
                    MyMsg.W("Validação de Dados",
                          "A data inserida para '" & NomeData & "' é inválida !" & ControlChars.NewLine _
                          & "Formato da data : dd-mm-aaaa .")

                    If Caixa.Visible = True Then
                        Caixa.Focus()
                    End If
                End If

                Exit Function
            End If
        End If

        TudoOK = True
        Return TudoOK
    End Function

    ''' <summary>
    ''' Valida os formatos das horas introduzidos nas caixas
    ''' </summary>
    ''' <param name="NomeHora">Nome a colocar na mensagem, caso seja necessário.</param>
    ''' <param name="Caixa">MaskedTextBox(new Caixa)</param>
    ''' <returns>boolean</returns>
    Public Shared Function ValidaHorasCaixas(NomeHora As String, Caixa As MaskedTextBox, MostraMensagem As Boolean) As Boolean

        ' As with the date validators, each Exit Function returns False by default.
        Dim TudoOK As Boolean = False

        ' An empty box or the bare mask "  :" is accepted as no time entered.
        If Caixa.Text <> "" And Caixa.Text <> "  :" Then

            ' hh:mm is 5 characters. Unlike the date validators, focus is moved back to a visible
            ' box here even when MostraMensagem is False.
            If Len(Trim(Caixa.Text)) < 5 Then
                If MostraMensagem Then
                    MyMsg.W("A Hora inserida para '" & NomeHora & "' é inválida !" & ControlChars.NewLine _
                          & "Formato da hora : hh:mm .", "Validação de Campos")
                End If

                If Caixa.Visible = True Then
                    Caixa.Focus()
                End If

                Exit Function
            End If

            Dim Hora As String
            Dim Minuto As String

            ' Hour is characters 1-2 (untrimmed) and minute is characters 4-5 (trimmed).
            ' ENumero(String) uses Integer.TryParse, which tolerates surrounding spaces, so " 9"
            ' passes as hour 9 while a minute of "5 " trims to one character and fails.
            Hora = Mid(Caixa.Text, 1, 2)
            Minuto = Trim(Mid(Caixa.Text, 4, 2))

            If ENumero(Hora) = True Then
                ' Accepts hours 00-23 only.
                If Len(Hora) < 2 Or CInt(Hora) >= 24 Then
                    If MostraMensagem Then
                        MyMsg.W("A Hora inserida para '" & NomeHora & "' é inválida !" & ControlChars.NewLine _
                              & "Formato da hora : hh:mm .", "Validação de Campos")
                    End If

                    If Caixa.Visible = True Then
                        Caixa.Focus()
                    End If

                    Exit Function
                End If
            Else
                If MostraMensagem Then
                    MyMsg.W("A Hora inserida para '" & NomeHora & "' é inválida !" & ControlChars.NewLine _
                          & "Formato da hora : hh:mm .", "Validação de Campos")
                End If

                If Caixa.Visible = True Then
                    Caixa.Focus()
                End If

                Exit Function
            End If

            If ENumero(Minuto) = True Then
                ' Accepts minutes 00-59 only.
                If Len(Minuto) < 2 Or CInt(Minuto) > 59 Then
                    If MostraMensagem Then
                        MyMsg.W("A Hora inserida para '" & NomeHora & "' é inválida !" & ControlChars.NewLine _
                              & "Formato da hora : hh:mm .", "Validação de Campos")
                    End If

                    If Caixa.Visible = True Then
                        Caixa.Focus()
                    End If

                    Exit Function
                End If
            Else
                If MostraMensagem Then
                    MyMsg.W("A Hora inserida para '" & NomeHora & "' é inválida !" & ControlChars.NewLine _
                          & "Formato da hora : hh:mm .", "Validação de Campos")
                End If

                If Caixa.Visible = True Then
                    Caixa.Focus()
                End If

                Exit Function
            End If

        End If

        TudoOK = True
        Return TudoOK

    End Function

    ''' <summary>
    ''' Conversão de Datas Minha.
    ''' Evita problemas de Data Americana / Portuguesa no SO.
    ''' Validação de uma data.
    ''' </summary>
    Public Shared Function CDateMinha(data As String) As DateTime
        ' The assignment of a dd-MM-yyyy literal throws under a culture that cannot read that
        ' order. In that case the whole block is abandoned and the manual parse in the Catch runs
        ' instead; otherwise data is converted with the current culture.
        Try
            Dim aux As DateTime
            aux = "31-08-2009" 'testa se é uma data, se não for causa excepção
            aux = data
            Return aux

        Catch ex As Exception
            'não é Portuguesa, assumir americana
            Try

                Dim Ano As Integer = 0
                Dim Mes As Integer = 0
                Dim Dia As Integer = 0
                Dim novadata As DateTime

                Dim arrD() As String

                ' Dash-separated input is split and the order is chosen by the first part. A first
                ' part above 100 is read as yyyy-mm-dd, otherwise as dd-mm-yyyy. Example:
                ' "2019-08-31" gives year 2019, month 8, day 31.
                If InStr(data, "-", CompareMethod.Text) Then
                    arrD = Split(data, "-")

                    If CInteger(arrD(0)) > 100 Then 'yyyy mm dd
                        Dia = CInteger(arrD(2))
                        Mes = CInteger(arrD(1))
                        ' A year part longer than four characters, such as "2009 10:30" with a
                        ' trailing time, keeps only its first four characters.
                        If Len(arrD(0)) > 4 Then
                            Ano = CInteger(Mid(arrD(0), 1, 4))
                        Else
                            Ano = CInteger(arrD(0))
                        End If
                    Else 'dd mm yyyy
                        Dia = CInteger(arrD(0))
                        Mes = CInteger(arrD(1))
                        If Len(arrD(2)) > 4 Then
                            Ano = CInteger(Mid(arrD(2), 1, 4))
                        Else
                            Ano = CInteger(arrD(2))
                        End If
                    End If

                    novadata = New DateTime(Ano, Mes, Dia)

                ElseIf InStr(data, "/", CompareMethod.Text) Then
                    ' Slash-separated input is read as month/day/year. For example, "08/31/2009"
                    ' builds year 2009, month 8, day 31.
                    arrD = Split(data, "/")

                    If Len(arrD(2)) > 4 Then
                        Ano = CInteger(Mid(arrD(2), 1, 4))
                    Else
                        Ano = CInteger(arrD(2))
                    End If

                    novadata = New DateTime(Ano, CInteger(arrD(0)), CInteger(arrD(1)))

                End If
                ' Input with neither separator leaves novadata at its default DateTime value.
                Return novadata

            Catch
                ' Any failure in the fallback, such as too few parts or an out-of-range month or
                ' day, returns the current date and time instead of throwing.
                Return Now()
            End Try

        End Try
    End Function

    ''' <summary>
    ''' intermedio - usar função usando o formato da data - resolve um problema do pacote i9 data - em consula na seccao de documentos e correio
    ''' </summary>
    Public Shared Function CDateMinhaNullable(Data As String, Formato As String) As Date?
        ' Delegates format-driven parsing to the global UtilService; the nullable variant lets
        ' callers distinguish an unparsable value.
        Return InovarServices.GLOBAL_.UtilService.CDateMinhaNullable(Data, Formato)
    End Function

    Public Shared Function CDateMinha(Data As String, Formato As String) As DateTime
        Return InovarServices.GLOBAL_.UtilService.CDateMinha(Data, Formato)
    End Function

    Public Shared Function CDateddMMyyyy(Data As System.DateTime) As String
        ' Pads day and month to two digits by hand. For example, day 5 of month 3 gives "05-03-"
        ' followed by the year, which is not padded.
        Return IIf(Data.Day < 10, "0", "") & CStr(Data.Day) & "-" & IIf(Data.Month < 10, "0", "") & CStr(Data.Month) & "-" & CStr(Data.Year)
    End Function

    ''' <summary>
    ''' Key-press filter using character codes: backspace 8, tab 9, line feed 10, carriage return
    ''' 13, escape 27, comma 44, period 46 and digits 48-57 return True; every other code returns
    ''' False.
    ''' </summary>
    Public Shared Function ENumero(ByVal Tecla As Integer) As Boolean

        Select Case Tecla
            Case 8, 9, 10, 13, 27, 44, 46, 48, 49, 50, 51, 52, 53, 54, 55, 56, 57
                ENumero = True
            Case Else
                ENumero = False
        End Select

    End Function

#End Region

#Region "Telefone - Tratamento de Telefones"

    ''' <summary>
    ''' Verifica se o valor de uma caixa - Telefone é numérico.
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Shared Function ChekENumero(ByVal Valor As String) As Boolean
        ' Every character must be one of the ten ASCII digits, so spaces, "+" or "-" make the
        ' result False. An empty string returns True because the loop never runs.
        Dim Numeros As List(Of String) = New String() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "0"}.ToList()
        Dim [Char] As String

        For i As Integer = 1 To Len(Valor)
            [Char] = Mid(Valor, i, 1)
            If Not Numeros.Contains([Char]) Then Return False
        Next
        Return True
    End Function

#End Region

#Region "NIF - Tratamento de NIFs"

    ''' <summary>
    ''' Verifica se é um NIF válido
    ''' </summary>
    Public Shared Function ValidaNIF(ByVal nif As String) As Boolean


        ' An application setting "IgnoraValidacaoNIF" equal to 1 short-circuits validation.
        ' Non-numeric text becomes 0 through CInteger and then fails the length check in the
        ' Integer overload.
        If CInteger(ConfigurationManager.AppSettings("IgnoraValidacaoNIF")) = 1 Then
            Return True
        End If

        Return ValidaNIF(CInteger(nif))
    End Function

    Public Shared Function ValidaNIF(ByVal nif As Integer) As Boolean
        ' A second bypass flag is read from Vars.SingularCases before any arithmetic is done.
        If Vars.SingularCases.IgnoraValidacaoNIF() Then
            Return True
        End If

        ' The number must have exactly nine digits as an Integer, so a value with a leading zero
        ' arrives shorter and is rejected.
        If Len(CStr(nif)) <> 9 Then
            Return False
        End If

        Dim CheckDig As Integer = CInt(Microsoft.VisualBasic.Right(CStr(nif), 1))
        Dim NifTrat As String = CStr(nif)
        Dim soma As Integer = 0
        Dim modulo As Integer

        ' Weights 2 to 9 are applied to the first eight digits in order, and the remainder of the
        ' sum modulo 11 must equal the ninth digit, with remainder 10 mapped to 0. Example:
        ' 123456789 gives 2*1+3*2+4*3+5*4+6*5+7*6+8*7+9*8 = 240, and 240 mod 11 = 9, which matches
        ' the last digit, so it is accepted.
        For i As Integer = 2 To 9
            soma = soma + (i * CInt(Mid(NifTrat, i - 1, 1)))
        Next

        modulo = soma Mod 11

        If modulo = 10 Then
            Return CheckDig = 0
        Else
            Return CheckDig = modulo
        End If

    End Function

#End Region

#Region "Clock - Tratamento de Relogio"    
    Public Shared Sub UpdateConfig(ByVal strKey As String, ByVal strValue As String)

        ' Opens the executable's own configuration file, not a per-user one, so the change affects
        ' every user of the process.
        Dim Config As Configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(
            System.Configuration.ConfigurationUserLevel.None)


        ' Adds the key if it is absent and overwrites it otherwise, so repeated calls never create
        ' duplicate entries.
        If Config.AppSettings.Settings(strKey) Is Nothing Then
            Config.AppSettings.Settings.Add(strKey, strValue)
        Else
            Config.AppSettings.Settings(strKey).Value = strValue
        End If

        ' Only modified sections are written. RefreshSection forces later
        ' ConfigurationManager.AppSettings reads to reload from disk instead of returning the
        ' cached values.
        Config.Save(System.Configuration.ConfigurationSaveMode.Modified)
        ConfigurationManager.RefreshSection("appSettings")

    End Sub

#End Region

#Region "General - Tratamento de Datas em Extenso"

    Public Shared Function DaNomeMes(ByVal mes As Integer, Optional abreviatura As Boolean = False) As String
        'Chama a função no EB.GLOBAL! Com esta chamada local porque o CALANDARIO ainda não está global!
        Dim uService As New InovarServices.GLOBAL_.UtilService
        Return uService.DaNomeMes(mes, abreviatura)
    End Function

    Public Shared Function DaDiaSemana(ByVal diaSemana As Integer, Optional numerico As Boolean = False) As String
        ' Indexes follow System.DayOfWeek, where 0 is Sunday and 6 is Saturday. Out-of-range
        ' values give an empty string rather than throwing.
        If diaSemana < 0 OrElse diaSemana > 6 Then
            Return ""
        End If

        ' Row 0 holds the short ordinal forms ("2ª-feira") and row 1 the full names; numerico
        ' picks row 0.
        Dim dias As String()() = New String()() {
            New String() {"domingo", "2ª-feira", "3ª-feira", "4ª-feira", "5ª-feira", "6ª-feira", "sábado"},
            New String() {"domingo", "segunda-feira", "terça-feira", "quarta-feira", "quinta-feira", "sexta-feira", "sábado"}
        }

        If numerico Then
            Return dias(0)(diaSemana)
        End If

        Return dias(1)(diaSemana)
    End Function

    ''' <summary>
    ''' Builds "[weekday, ]day de month de year" with no zero padding. For example, a Monday on day
    ''' 5 of month 3 gives "segunda-feira, 5 de " followed by DaNomeMes(3), " de " and the year.
    ''' </summary>
    Public Shared Function ConstroiDataExtenso(ByVal data As Date, ByVal colocaDiaSemana As Boolean) As String
        Dim diasemana As String = ""

        If colocaDiaSemana Then
            diasemana = DaDiaSemana(data.DayOfWeek) & ", "
        End If

        Dim mes As String = DaNomeMes(data.Month)
        Return diasemana & data.Day & " de " & mes & " de " & data.Year
    End Function

#End Region

#Region "Numerais Decimais"

    ''' <summary>
    ''' Textbox that only allows non-negative decimal numbers
    ''' </summary>
    Public Shared Function PositiveDecimal() As TextBoxValidation
        Dim errorMessage As String = "Este campo espera um número decimal maior ou igual a zero."
        ' Digits with an optional comma and further digits: "12" and "12,5" match, while "12.5"
        ' and "" do not. The third argument restricts which characters can be typed.
        Return GenericValidator("[0-9]+(,[0-9]+){0,1}", errorMessage, ",0-9")
    End Function

    Public Shared Function PositiveDecimalVazio() As TextBoxValidation
        Dim errorMessage As String = "Este campo espera um número decimal maior ou igual a zero."
        ' Unlike PositiveDecimal, this pattern accepts an empty value and either a comma or a dot
        ' as the decimal separator, such as "3.5" or ",5".
        Return GenericValidator("^\d*([,.]\d+)?$", errorMessage, ",0-9")
    End Function

    Public Shared Function PositiveInteger() As TextBoxValidation
        Dim errorMessage As String = "Este campo espera um número inteiro maior ou igual a zero."
        Return GenericValidator("[0-9]+", errorMessage, "0-9")
    End Function

    Public Shared Function PositiveIntegerComVazios() As TextBoxValidation
        Dim errorMessage As String = "Este campo espera um número inteiro maior ou igual a zero."
        ' The star quantifier lets the empty string through, so the field may be left blank.
        Return GenericValidator("[0-9]*", errorMessage, "0-9")
    End Function

    Public Shared Function PositiveIntegerComVazios1A5() As TextBoxValidation
        Dim errorMessage As String = "Este campo espera um número inteiro entre 1 e 5."
        ' The pattern accepts any run of the digits 1 to 5, including an empty value.
        Return GenericValidator("[1-5]*", errorMessage, "1-5")
    End Function

    Public Shared Function PositiveIntegerComVazios1A20() As TextBoxValidation
        Dim errorMessage As String = "Este campo espera um número inteiro entre 1 e 20."
        ' Matches 1-9, 10-19, 20 or an empty value. Typing 0 is allowed so that 10 and 20 can be
        ' entered, but "0" alone does not match.
        Return GenericValidator("([1-9]|1[0-9]|20)?", errorMessage, "0-9")
    End Function

#End Region

#Region "Bilhetes de Identidade"

    ''' <summary>
    ''' Permite validar números inputados como BI.
    ''' </summary>
    Public Shared Function NumeroBI() As TextBoxValidation
        Dim errorMessage As String = "Este campo espera um número com 7 ou 8 digitos."
        ' Exactly seven or eight digits. The allowed-character list also permits a comma to be
        ' typed, although the pattern rejects it.
        Return GenericValidator("[0-9]{7,8}", errorMessage, ",0-9")
    End Function

#End Region

#Region "Textos - Compatibilidade"

    Public Shared Function VerificaCamposTextoNormal(Valor As String, Optional ColocarZero As Boolean = False) As String
        'usado para corrigir os campos texto vazios da base de dados depois de feito o import
        If Valor.ToString = "" Then
            If ColocarZero Then
                Return "0"
            Else
                Return ""
            End If
        Else
            Return Valor

        End If

    End Function

#End Region

#Region "Validadores"

    ''' <summary>
    ''' Wraps the pattern in ^...$ inside a JavaScript expression, String(value).match(/^pattern$/).
    ''' For example, "[0-9]+" becomes String(value).match(/^[0-9]+$/), so the whole value must
    ''' match, not just a part of it.
    ''' </summary>
    Private Shared Function GenericValidator(regex As String, errorMessage As String, allowedChars As String) As TextBoxValidation
        Dim validation As String = String.Format("String(value).match(/^{0}$/)", regex)
        Return New TextBoxValidation(validation, errorMessage, allowedChars)
    End Function

    Private Shared Function GenericValidator(regex As String, errorMessage As String) As TextBoxValidation
        Return GenericValidator(regex, errorMessage, "")
    End Function

#End Region

#Region "Datas - Tratamento de intervalos de datas"

    Public Shared Function VerificaDataEntreLimites(Data As DateTime, LimiteInferior As DateTime, LimiteSuperior As DateTime, MostraMensagem As Boolean) As Boolean

        ' Both limits are inclusive: a date equal to either bound is accepted.
        If (Data < LimiteInferior) Or (Data > LimiteSuperior) Then
            If MostraMensagem Then MyMsg.W("Data inválida.", "Validação de Campos")
            Return False
        Else
            Return True
        End If

    End Function

#End Region

#Region "VWG/ASP.NET"

    Public Shared Function GetVWGBaseURL(ByRef myForm As Gizmox.WebGUI.Forms.Control) As String
        Dim uri As System.Uri = myForm.Context.HttpContext.Request.Url
        Return uri.Scheme & "://" & uri.Host & ":" & uri.Port & uri.AbsolutePath.Substring(0, uri.AbsolutePath.LastIndexOf("/"c) + 1)
    End Function

    Public Shared Function GetPhysicalWebPath(ByRef myForm As Gizmox.WebGUI.Forms.Control) As String
        ' MapPath of the application root gets a trailing backslash, and any doubled backslash
        ' produced when MapPath already ended with one is collapsed, so the result always ends in
        ' exactly one "\".
        Return Replace(myForm.Context.Server.MapPath(myForm.Context.HttpContext.Request.ApplicationPath) & "\", "\\", "\")
    End Function

    Public Shared Function GetPhysicalWebPath(ByRef context As System.Web.HttpContext) As String
        Return Replace(context.Server.MapPath(context.Request.ApplicationPath) & "\", "\\", "\")
    End Function

    'pagina temporaria , ficheiro temporarios
    Public Shared Function GetPhysicalWebPathPastaTemporaria(ByRef myForm As Gizmox.WebGUI.Forms.Control,
                                                             Optional IDUtilizador As Integer = 0) As String

        Return GetPhysicalWebPathPastaTemporaria(myForm.Context.HttpContext, IDUtilizador)

    End Function

    Public Shared Function GetPhysicalWebPathPastaTemporaria(ByRef context As System.Web.HttpContext,
                                                             Optional IDUtilizador As Integer = 0) As String
        ' Resolves the application's physical root and normalises its trailing backslash the same
        ' way as GetPhysicalWebPath.
        Dim WebTempDirectory As String = context.Server.MapPath(context.Request.ApplicationPath)
        WebTempDirectory &= "\"
        WebTempDirectory = Replace(WebTempDirectory, "\\", "\")

        ' A non-zero user id gives each user a private Temp\<id>\ folder, while 0 shares Temp\.
        ' Either folder is created on demand, so the returned path ends in "\" and exists.
        If IDUtilizador <> 0 Then
            If Not IO.Directory.Exists(WebTempDirectory & "Temp\" & IDUtilizador) Then
                IO.Directory.CreateDirectory(WebTempDirectory & "Temp\" & IDUtilizador)
            End If

            Return WebTempDirectory & "Temp\" & IDUtilizador & "\"
        Else

            If Not IO.Directory.Exists(WebTempDirectory & "Temp") Then
                IO.Directory.CreateDirectory(WebTempDirectory & "Temp")
            End If

            Return WebTempDirectory & "Temp\"
        End If

    End Function

    Public Shared Function GetPhysicalWebPathNewTemp(ByRef myForm As Gizmox.WebGUI.Forms.Control) As String

        ' Appends a fresh GUID folder under the shared Temp folder, giving each call a unique
        ' path. Only the Temp folder is created here, so the caller must create the GUID folder
        ' before writing into it.
        Return Replace(GetPhysicalWebPathPastaTemporaria(myForm, 0) & "\" & Guid.NewGuid.ToString() & "\", "\\", "\")

    End Function

    Public Shared Function GetPhysicalPath(ByRef myForm As Gizmox.WebGUI.Forms.Control,
                                           ByVal myFolder As String,
                                           ByVal myFilename As String,
                                           Optional myCustomRootPath As String = Nothing) As String

        ' Without a custom root, the pieces are joined as plain strings, so myFolder must end with
        ' a backslash. With a custom root, the joined virtual path is resolved by Server.MapPath.
        If myCustomRootPath Is Nothing Then
            Return GetPhysicalWebPath(myForm) & myFolder & myFilename
        Else
            'o path passado e relativo, assumimos que aqij estamos a falar de recursos ASP e caminhos de pasta "trasnversais" ao root da aplicaçãoo
            Return myForm.Context.Server.MapPath(myCustomRootPath & myFolder & myFilename)
        End If

    End Function

    Public Shared Function GetASPNETBaseURL(ByRef myContext As System.Web.HttpContext) As String
        Dim request As System.Web.HttpRequest = myContext.Request
        Dim uri As System.Uri = request.Url

        Dim appPath As String = request.ApplicationPath
        If Not appPath.EndsWith("/") Then
            appPath &= "/"
        End If

        Return uri.Scheme & "://" & uri.Host & ":" & uri.Port & appPath
    End Function

    Public Shared Function GetASPNETBaseURL(ByRef myForm As Gizmox.WebGUI.Forms.Control) As String
        Return GetASPNETBaseURL(myForm.Context.HttpContext)
    End Function

    ''' <summary>
    ''' Constroi URL base da aplicação a partir do pedido actual
    ''' </summary>
    Public Shared Function GetBaseURL() As String
        ' Outside an HTTP request there is no URL to read, so callers get an empty string.
        If System.Web.HttpContext.Current Is Nothing Then
            Return String.Empty
        Else
            Try
                ' The original request URL and the markers "route", "inicial.wgx", "api" and
                ' "candidaturas.aspx" are handed to i9.Services.Helpers.Utils.GetBaseURL. Any
                ' exception it raises becomes an empty string.
                Return i9.Services.Helpers.Utils.GetBaseURL(System.Web.HttpContext.Current.Request.Url.OriginalString, {"route", "inicial.wgx", "api", "candidaturas.aspx"})
            Catch ex As Exception
                Return String.Empty
            End Try
        End If
    End Function

    Public Shared Function GetBaseURL_WithoutPort() As String

        Dim urlAtual As String = GetBaseURL()
        If String.IsNullOrEmpty(urlAtual) Then Return urlAtual
        Dim uri As System.Uri = New Uri(urlAtual)
        'GET BASE SEM O PORT - SE FOR 80 FICA
        If uri.Port > 0 Then
            urlAtual = urlAtual.Replace(":" & uri.Port, "")
        End If
        Return urlAtual

    End Function

    Public Shared Function GetHostFromBaseURL() As String
        Dim urlAtual As String = GetBaseURL()
        If String.IsNullOrEmpty(urlAtual) Then Return String.Empty

        Dim uri As System.Uri = New Uri(urlAtual)

        Return uri.Host
    End Function

    Public Shared Function IsBaseURL_HTTPS() As Boolean
        If System.Web.HttpContext.Current Is Nothing Then
            Return False
        End If

        ' False when there is no current request; otherwise reflects whether the current
        ' connection is HTTPS.
        Return System.Web.HttpContext.Current.Request.IsSecureConnection
    End Function

    Public Shared Function IsUrlServidorInovar() As Boolean
        ' A case-insensitive substring test of the base URL against two fixed domain suffixes. An
        ' empty base URL never matches.
        Dim url As String = GetBaseURL().ToLower()
        Return url.Contains(".vendor-hosting.example") OrElse
               url.Contains(".municipal-schools.example")
    End Function


#End Region

#Region "GUI - Construção de Combos"

    Public Shared Sub PreencheComboAnoLectivo(ByVal cmb As ComboBox, ByVal pkEscola As Integer)
        Dim dtAux As DataTable = New DataTable
        dtAux.Columns.Add("Ano", GetType(Integer))
        dtAux.Columns.Add("AnoTexto", GetType(String))
        dtAux.AcceptChanges()

        Dim anos As DALIDENT.AnoLectivoCollection
        ' Angolan installations use a separate school-year list; every other country uses the
        ' standard one.
        If InovarServices.Culture.GetCountry() = InovarServices.Culture.Country.AO Then
            anos = (New InovarServices.EnsinoBasico.AnoLectivoService).DaListaAnosLetivosAngola(pkEscola)
        Else
            anos = (New InovarServices.EnsinoBasico.AnoLectivoService).DaListaAnosLectivos(pkEscola)
        End If

        For Each ano As DALIDENT.AnoLectivo In anos
            dtAux.Rows.Add(ano.Ano, ano.AnoLectivoX)
        Next

        dtAux.AcceptChanges()
        ' Rows are bound with AnoTexto as the shown text and Ano as the value.
        Gui.FillCombo(cmb, dtAux, "AnoTexto", "Ano")
    End Sub

    Public Shared Sub PreencheComboDiasSemana(ByVal cmb As ComboBox)
        Dim dtAux As DataTable = New DataTable
        dtAux.Columns.Add("PK_Dia", GetType(Integer))
        dtAux.Columns.Add("Dia", GetType(String))
        dtAux.Columns.Add("DiaSemana", GetType(DayOfWeek))
        dtAux.AcceptChanges()

        ' PK_Dia is not the DayOfWeek number: Monday is 2 through Saturday 7, and the Sunday row
        ' has PK 0 with a blank label, so it acts as the "no day" choice.
        dtAux.Rows.Add(0, " ", DayOfWeek.Sunday)
        dtAux.Rows.Add(2, "Segunda-Feira", DayOfWeek.Monday)
        dtAux.Rows.Add(3, "Terça-Feira", DayOfWeek.Tuesday)
        dtAux.Rows.Add(4, "Quarta-Feira", DayOfWeek.Wednesday)
        dtAux.Rows.Add(5, "Quinta-Feira", DayOfWeek.Thursday)
        dtAux.Rows.Add(6, "Sexta-Feira", DayOfWeek.Friday)
        dtAux.Rows.Add(7, "Sábado", DayOfWeek.Saturday)

        dtAux.AcceptChanges()
        Gui.FillCombo(cmb, dtAux, "Dia", "PK_Dia")
        ' Clearing the selection leaves the combo with nothing chosen after binding.
        cmb.SelectedItem = Nothing
    End Sub

    Public Shared Sub PreencheComboTemposLectivosAgrupamento(ByVal cmb As ComboBox, ByVal idTurma As Integer, ByVal getempty As Boolean)
        Dim dtAux As DataTable = New DataTable
        dtAux.Columns.Add("Key", GetType(String))
        dtAux.Columns.Add("Descricao", GetType(String))
        dtAux.Columns.Add("HoraInicio", GetType(String))
        dtAux.Columns.Add("HoraFim", GetType(String))
        dtAux.AcceptChanges()

        ' The blank row has only two columns filled, with Key "0" after conversion to String.
        If getempty Then dtAux.Rows.Add(0, " ")
        ' Slots without a start time are skipped. The key joins start and end as "HH:mm#HH:mm" so
        ' both can be recovered by splitting on "#".
        For Each aux In New InovarServices.EnsinoBasico.AnoLectivoService().DaTemposLectivos(idTurma).FindAll(Function(x) x.HoraInicio <> "")
            dtAux.Rows.Add(aux.HoraInicio & "#" & aux.HoraTermo, aux.Tempo & " » " & aux.HoraInicio & " - " & aux.HoraTermo, aux.HoraInicio, aux.HoraTermo)
        Next

        dtAux.AcceptChanges()
        Gui.FillCombo(cmb, dtAux, "Descricao", "Key")
    End Sub

    Public Shared Sub PreencheComboTemposLectivosTurma(ByVal cmb As ComboBox, ByVal pkTurma As Integer, ByVal getempty As Boolean)
        Dim dtAux As DataTable = New DataTable
        dtAux.Columns.Add("PK_Tempo", GetType(Integer))
        dtAux.Columns.Add("Descricao", GetType(String))
        dtAux.Columns.Add("HoraInicio", GetType(String))
        dtAux.Columns.Add("HoraFim", GetType(String))
        dtAux.Columns.Add("Tempo", GetType(String))
        dtAux.AcceptChanges()

        If getempty Then dtAux.Rows.Add(0, " ")
        ' Unlike the agrupamento variant, the value here is the slot's primary key, and the
        ' displayed text joins the slot name with its time range.
        For Each aux In New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaTemposLectivosTurma(pkTurma, False).Where(Function(x) x.HoraInicio <> "")
            dtAux.Rows.Add(aux.PK_TempoLectivoTurma, aux.Tempo & " » " & aux.HoraInicio & " - " & aux.HoraTermo, aux.HoraInicio, aux.HoraTermo, aux.Tempo)
        Next

        dtAux.AcceptChanges()
        Gui.FillCombo(cmb, dtAux, "Descricao", "PK_Tempo")
    End Sub

    Public Shared Sub PreencheComboTemposLectivosTurmaNovo(ByRef cmb As ComboBox, ByVal pkTurma As Integer, ByVal getempty As Boolean)
        Dim dtAux As DataTable = New DataTable
        dtAux.Columns.Add("ID", GetType(String))
        dtAux.Columns.Add("Descricao", GetType(String))
        dtAux.Columns.Add("HoraInicio", GetType(String))
        dtAux.Columns.Add("HoraTermo", GetType(String))
        dtAux.AcceptChanges()

        If getempty Then dtAux.Rows.Add("", "", "", "")
        For Each aux In New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaTemposLectivosTurma(pkTurma, False).Where(Function(x) x.HoraInicio <> "")
            ' The ID is the start time alone, so two slots starting at the same time share the
            ' same value.
            dtAux.Rows.Add(aux.HoraInicio, aux.HoraInicio & " - " & aux.HoraTermo, aux.HoraInicio, aux.HoraTermo)
        Next

        dtAux.AcceptChanges()
        cmb.SetDataSource(dtAux, "ID", "Descricao")
    End Sub

    Public Shared Sub PreencheComboTemposLectivosTurmaNovo(ByRef cmb As ComboBox, ByVal pkTurma As Integer, ByVal getempty As Boolean, ByVal extavalue As Integer, ByVal extraDisplay As String)
        Dim dtAux As DataTable = New DataTable
        dtAux.Columns.Add("ID", GetType(String))
        dtAux.Columns.Add("Descricao", GetType(String))
        dtAux.Columns.Add("HoraInicio", GetType(String))
        dtAux.Columns.Add("HoraTermo", GetType(String))
        dtAux.AcceptChanges()

        If getempty Then dtAux.Rows.Add("", "", "", "")
        ' The extra entry goes after the optional blank row and before the time slots. Its integer
        ' value is stored as text because the ID column is String.
        dtAux.Rows.Add(extavalue, extraDisplay, "", "")
        For Each aux In New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaTemposLectivosTurma(pkTurma, False).Where(Function(x) x.HoraInicio <> "")
            dtAux.Rows.Add(aux.HoraInicio, aux.HoraInicio & " - " & aux.HoraTermo, aux.HoraInicio, aux.HoraTermo)
        Next

        dtAux.AcceptChanges()
        cmb.SetDataSource(dtAux, "ID", "Descricao")
    End Sub

#End Region

#Region "PDF - Javascript "

    ''' <summary>
    ''' Junta vários PDF's em um a partir de um array de Streams
    ''' </summary>
    Public Shared Function JuntarVariosPDFsNumSo(ByVal Ctrl As Gizmox.WebGUI.Forms.Control, ByVal ListaPDFs As List(Of System.IO.Stream), Optional folhaEmBrancoParaSeparar As Boolean = False) As Byte()
        ' Delegates the merge to UtilService, optionally inserting a blank page between documents,
        ' and returns the combined file as bytes.
        Return InovarServices.GLOBAL_.UtilService.JuntarVariosPDFsNumSo(ListaPDFs, folhaEmBrancoParaSeparar, False)
    End Function

    Public Shared Function Empty(value As Object) As Boolean
        Dim uService As New InovarServices.GLOBAL_.UtilService
        Return uService.Empty(value)
    End Function

    Public Shared Function EmptyExtended(ByVal value As Object) As Boolean
        Dim uService As New InovarServices.GLOBAL_.UtilService
        Return uService.EmptyExtended(value)
    End Function

    Public Shared Function ProcessoValido(ByVal Processo As Integer, MostraMensagem As Boolean) As Boolean
        ' Loads the student record whose process number equals Processo. It counts as valid when
        ' the loaded entity does not report IsNew.
        Dim aux As New DALIDENT.IdentAluno(DALIDENT.IdentAluno.Columns.NumeroProcesso, Processo)
        ProcessoValido = Not aux.IsNew()

        If MostraMensagem And Not ProcessoValido Then
            MyMsg.W("Processo inválido.")
        End If

        Return ProcessoValido
    End Function

    Public Shared Function ENumero(texto As String, Optional mostraMensagem As Boolean = False) As Boolean
        Dim TudoOK As Boolean = True
        Dim dummy As Integer
        ' Integer.TryParse accepts surrounding spaces and a sign, but not decimals, so "12,5"
        ' fails. Blank text returns False without a message, while other non-integers warn only
        ' when mostraMensagem is set.
        If Not Integer.TryParse(texto, dummy) Then
            TudoOK = False
            If (Trim(texto) = "") Then
                Return False
            End If

            If mostraMensagem Then MyMsg.W("Neste campo só são permitidos números.")

        End If

        Return TudoOK
    End Function

    Public Shared Function IsDecimal(Texto As String, MostraMensagem As Boolean) As Boolean

        Dim TudoOK As Boolean = True
        Dim dummy As Double

        ' Double.TryParse follows the current culture, so whether "1.5" or "1,5" is accepted
        ' depends on the server's regional settings. Blank input is rejected silently.
        If Not Double.TryParse(Texto, dummy) Then
            TudoOK = False
            If (Trim(Texto) = "") Then
                Return False
            End If

            If MostraMensagem Then
                MyMsg.W("Neste campo só são permitidos decimais.")
            End If
        End If
        Return TudoOK
    End Function

    Public Shared Function BIValido(bi As String, digito As Integer, validarDigito As Boolean) As Boolean
        Dim utilService As New InovarServices.GLOBAL_.UtilService
        Dim stringBI As String = Trim(bi)

        ' The trimmed number must be 8 or 9 characters and parse as an Integer. When validarDigito
        ' is set, the check digit that UtilService derives from bi must equal digito.
        If stringBI.Length < 8 OrElse stringBI.Length > 9 OrElse stringBI = "" OrElse Not ENumero(stringBI, False) Then
            Return False
        End If

        If validarDigito Then
            Return utilService.DaDigitoBI(bi) = digito
        End If

        Return True
    End Function

    ''' <summary>
    ''' Esta funcao recebe um array de validações no formato (BadData, Mensagem), verifica
    ''' se há algum erro, mostra todos os erros se houver em conjunto e retorna TRUE, senão
    ''' retorna falso.
    ''' </summary>
    ''' <param name="validation">Array de validações a recolher</param>
    ''' <returns>True se pelo menos um BadData for true (ops!), false caso contrário</returns>
    Public Shared Function BadDataOn(ParamArray validation() As Tuple(Of Boolean, String)) As Boolean
        ' Each tuple is (isError, message). Every failing message is shown in one warning, joined
        ' by newlines, so the user sees all problems at once.
        Dim errorsOnly = validation.Where(Function(x) x.Item1)
        If errorsOnly.Count <= 0 Then
            Return False
        End If

        Dim errorsMessages = errorsOnly.Select(Function(x) x.Item2)
        MyMsg.W(errorsMessages, ControlChars.NewLine)

        Return True
    End Function

    ''' <summary>
    ''' Esta função recebe um array de validações no formato dicionário de (Nome Validação : BadData: Boolean), 
    ''' e para aqueles que têm BadData = TRUE, chama o MyMsg com a lista de chaves do dicionário que têm bad = true.
    ''' </summary>
    ''' <returns>True se pelo menos um bad, false caso contrário</returns>
    Public Shared Function BadDataOn(values As Dictionary(Of String, Boolean)) As Boolean
        ' Here the dictionary keys are the messages and True marks a failure. Dictionary order
        ' decides the order of the lines shown.
        Dim errorsOnly = values.Where(Function(x) x.Value)
        If errorsOnly.Count = 0 Then
            Return False
        End If

        Dim errorsMessages = errorsOnly.Select(Function(x) x.Key)
        MyMsg.W(errorsMessages, ControlChars.NewLine)

        Return True
    End Function

    ''' <summary>
    ''' Esta função recebe um array de validações no formato dicionário de (Nome Validação : BadData: Boolean), 
    ''' e para aqueles que têm BadData = TRUE, chama o MyMsg com a lista de chaves do dicionário que têm bad = true.
    ''' </summary>
    ''' <param name="onClosed">Acção a executar quando mensagem é fechada</param>
    ''' <returns>True se pelo menos um bad, false caso contrário</returns>
    Public Shared Function BadDataOn(values As Dictionary(Of String, Boolean), onClosed As System.Action) As Boolean
        Dim errorsOnly = values.Where(Function(x) x.Value)
        If errorsOnly.Count = 0 Then
            Return False
        End If

        ' The joined text and the callback are passed to MyMsg.W together. The return value only
        ' reports whether any error existed.
        MyMsg.W(String.Join(Environment.NewLine, errorsOnly.Select(Function(x) x.Key)), onClosed)

        Return True
    End Function

#End Region

#Region " Conversão de Valores "

    Public Shared Function CBoolean(ByVal valor As Object) As Boolean
        Return CBoolean(valor, False)
    End Function

    Public Shared Function CBoolean(ByVal valor As Object, ifCant As Boolean) As Boolean
        ' Empty values, as judged by UtilService.Empty, return ifCant. Boolean.TryParse accepts
        ' only "True" or "False" in any case, so "1" or "sim" also fall back to ifCant.
        If Empty(valor) Then Return ifCant

        Dim aux As Boolean
        If Not Boolean.TryParse(Trim(valor), aux) Then Return ifCant
        Return aux
    End Function

    Public Shared Function CInteger(ByVal valor As Object) As Integer
        Return CInteger(valor, 0)
    End Function

    Public Shared Function CInteger(ByVal valor As Object, ifCant As Integer) As Integer
        ' Trims and parses as Integer: "007" gives 7, while "12,5", "abc" or overflow beyond Int32
        ' give ifCant.
        If Empty(valor) Then Return ifCant

        Dim aux As Integer
        If Not Integer.TryParse(Trim(valor), aux) Then Return ifCant
        Return aux
    End Function

    Public Shared Function CString(ByVal valor As Object) As String
        ' Only Nothing maps to an empty string; every other value goes through CStr and its
        ' conversion rules.
        If valor Is Nothing Then
            Return ""
        End If

        Return CStr(valor)
    End Function

    Public Shared Function CData(ByVal valor As String) As DateTime
        ' Parses the trimmed text with the current culture through Date.TryParse.
        Dim aux As New DateTime(1900, 1, 1)
        Date.TryParse(Trim(valor), aux)
        Return aux
    End Function

    Public Shared Function IfNotDateReturnEmpty(ByVal Value As String) As String
        Try
            ' Any value that CDate cannot convert makes the exception path return "". Valid dates
            ' come back as zero-padded dd-mm-yyyy.
            Return CDate(Trim(Value)).To_ddmmyyyy_ZeroPadded
        Catch
            Return ""
        End Try
    End Function

    Public Shared Function CDouble(Valor As String) As Double
        Return InovarServices.EnsinoBasico.UtilService.CDouble(Valor)
    End Function

    Public Shared Function CDouble(Valor As String, replaceValue As Double) As Double
        Return InovarServices.EnsinoBasico.UtilService.CDouble(Valor, replaceValue)
    End Function


    Public Shared Function CDoublePontosParaVirgula(valor As String) As Double
        Dim result As Double = 0.0
        valor = Trim(valor)
        ' The text must first parse under the current culture, otherwise the result is 0.
        If Not Double.TryParse(valor, result) Then Return 0.0

        'at this stage the representation for decimals can be commas or points, we don't know
        'if its integers then ok, it really doesn't matter representation. If its decimals, its important!

        valor = Replace(valor, ",", ".")

        'get all non numeric characters excluding , or .
        Dim nonNumericCharacters = valor.Where(Function(x) Not IsNumeric(x)).ToList()
        ' After the comma to dot replacement, the only separator that can remain is ".". With
        ' none, the text is an integer and is converted directly, so "12" gives 12.
        nonNumericCharacters.RemoveAll(Function(x) x <> "," AndAlso x <> ".")
        If nonNumericCharacters.Count = 0 Then
            'then represention must be integer
            Return CDbl(valor)
        End If

        'then represention must be decimal
        'so we take the first character and that is for sure the decimal separator
        'now the last part is devoted to the decimals.
        Dim sepChar As String = nonNumericCharacters.Item(0)
        ' Everything before the last separator is glued together as the integer part and the last
        ' piece becomes the decimals. For example, "1.234,5" becomes "1.234.5", which splits into
        ' "1", "234" and "5" and is rebuilt as "1234,5"; under a comma-decimal culture CDbl reads
        ' that as 1234.5.
        Dim arrNums() As String = Split(valor, sepChar)

        Dim integers As String = ""
        For i As Integer = 0 To arrNums.Length - 2
            integers = integers & arrNums(i)
        Next
        Dim decimals As String = arrNums(arrNums.Length - 1)
        Return CDbl(integers & "," & decimals)
    End Function

    Public Shared Function FormatarTexto2CasaDecimais(ByVal Valor As Decimal) As String
        Dim formato As String = "0.00"
        Dim guarda As String
        Dim myDecimal As Decimal = Math.Abs(Valor)

        ' The format is chosen from the absolute value. Up to 9999 there is no grouping, so
        ' -1500.5 gives "1500.50" and then "-1500.50". Above that, the comma in the pattern turns
        ' on digit grouping, so 12345.678 gives "12,345.68". Group and decimal symbols follow the
        ' current culture, and values beyond the last band fall back to "0.00".
        Select Case True
            Case myDecimal > 9999 And myDecimal <= 99999
                formato = "0,000.00"
            Case myDecimal > 99999 And myDecimal <= 999999
                formato = "00,000.00"
            Case myDecimal > 999999 And myDecimal <= 9999999
                formato = "000,000.00"
            Case myDecimal > 9999999 And myDecimal <= 99999999
                formato = "0,000,000.00"
            Case myDecimal > 99999999 And myDecimal <= 999999999
                formato = "00,000,000.00"
            Case myDecimal > 999999999 And myDecimal <= 9999999999D
                formato = "000,000,000.00"
            Case myDecimal > 9999999999D And myDecimal <= 99999999999D
                formato = "0,000,000,000.00"
        End Select

        guarda = Format(myDecimal, formato)
        ' The sign is added by hand because the absolute value is what gets formatted.
        If Valor < 0 Then guarda = "-" & guarda
        Return guarda

    End Function

    Public Shared Function IfZeroReturnEmptyValue(ByVal value As String) As String
        ' Both conditions are needed: "abc" also converts to 0 through CInteger, but fails
        ' IsNumeric and is returned trimmed. " 0 " and "00" return "".
        If CInteger(value) = 0 AndAlso IsNumeric(value) Then
            Return ""
        End If

        Return Trim(value)
    End Function

    ''' <summary>
    ''' Efectua casting seguro de qualquer data para uma string no formato mais sucinto.
    ''' </summary>
    Public Shared Function CDateToStr(value As String, Optional ifnotdate As String = "__-__-____") As String
        ' Uses the "__-__-____" mask as the default result when the value is not a valid date
        ' according to UtilService.EData.
        If Not EData(value) Then Return ifnotdate
        Return CDate(value).To_ddmmyyyy_ZeroPadded
    End Function

    Public Shared Function CDateToStr(value As Date, Optional ifnotdate As String = "__-__-____") As String
        If Not EData_Date(value) Then Return ifnotdate
        Return value.To_ddmmyyyy_ZeroPadded
    End Function

    Public Shared Function CDateToStr(data As Date?, Optional ifnotdate As String = "__-__-____") As String
        ' A Nothing value and a value that UtilService.EData rejects both give the mask.
        If Not data.HasValue Then Return ifnotdate
        If Not EData_Date(data.Value) Then Return ifnotdate
        Return data.Value.To_ddmmyyyy_ZeroPadded
    End Function

#End Region

#Region "SessionHelper"

    Public Shared Function EData_Date(data As Date) As Boolean
        Dim uService As New InovarServices.GLOBAL_.UtilService()
        Return uService.EData(data)
    End Function

    Public Shared Function EData(data As String) As Boolean
        Dim uService As New InovarServices.GLOBAL_.UtilService
        Return uService.EData(data)
    End Function

    ''' <summary>
    ''' The time is passed ByRef straight through to UtilService.EHora.
    ''' </summary>
    Public Shared Function EHora(ByRef hora As String) As Boolean
        Dim uService As New InovarServices.GLOBAL_.UtilService
        Return uService.EHora(hora)
    End Function

    ''' <summary>
    ''' Instance method, unlike the rest of the class. It returns the first character of each
    ''' space-separated word, so "Ana  Maria Silva" gives "AMS". The empty pieces created by double
    ''' spaces are skipped, and only the space character splits words.
    ''' </summary>
    Public Function GetFirstCharBetweenSpaces(text As String) As String

        Dim values As String() = Split(text, " ")
        Dim values2 As IEnumerable(Of String) = values.Where(
            Function(x) Trim(x) <> "").Select(
            Function(x) CStr(x(0)))

        Return String.Join("", values2)
    End Function

    Public Shared Function VerificaNivelEnsino(pkAno As Integer) As Dictionary(Of InovarServices.EnsinoBasico.NivelEnsino, Boolean)

        Dim serv As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout()
        Return serv.VerificaNivelPeloAno(pkAno)
    End Function

    Public Shared Function ToDate(data As String, hora As String) As Date
        ' The fail value is returned for an invalid date, an invalid time, or a combination that
        ' Date.Parse cannot read.
        Dim fail As Date = New Date(1900, 1, 1, 0, 0, 0)

        If Not EData(data) Then
            Return fail
        End If

        If Not EHora(hora) Then
            Return fail
        End If

        Try
            ' The date is rebuilt as dd-MM-yyyy and the time appended, then parsed with the
            ' current culture.
            Return Date.Parse(CDate(data).ToString("dd-MM-yyyy") & " " & hora)
        Catch
            Return fail
        End Try

    End Function

    Public Shared Function ToDate(data As Date, hora As String) As Date
        Dim uService As New InovarServices.GLOBAL_.UtilService
        Return uService.ToDate(data, hora)
    End Function

    Public Shared Function BuildClockFileName(extension As String) As String

        ' Builds a sortable timestamp name, yyyyMMddHHmmss plus the extension. For example,
        ' 09:05:03 on day 7 of month 3 gives the year followed by "0307090503.csv". Each part is
        ' read from Now separately.
        Dim year As Integer = Now.Year
        Dim month As String = Now.Month.ToString.PadLeft(2, "0")
        Dim day As String = Now.Day.ToString.PadLeft(2, "0")
        Dim hour As String = Now.Hour.ToString.PadLeft(2, "0")
        Dim minute As String = Now.Minute.ToString.PadLeft(2, "0")
        Dim second As String = Now.Second.ToString.PadLeft(2, "0")

        Return year.ToString & month.ToString & day.ToString & hour.ToString & minute.ToString & second.ToString & "." & extension

    End Function

    ''' <summary>
    ''' Devolve ex: " (EX)" se situação fosse Pk = 2 e " (DP)" se a descrição da Situação Disciplina fosse Pk = 2
    ''' Para situações de Matrícula Normal e Desistência/Transferência, mostra descrição dessa situação
    ''' Para situação de Disciplina, mostra descrição da situação disciplina
    ''' Para as restantes do Manual de Boas Práticas, mostra string vazia
    ''' </summary>
    Public Function ControiTextoParaSituacao(pkSit As Integer, desc As String, pkSitDisc As Integer, descDisc As String) As String
        ' Unless the enrolment situation is Matricula or Transferencia, the enrolment description
        ' is shown in upper case, as " (DESC)". For those two situations, the discipline
        ' description is shown unless the discipline situation is Disciplina, in which case the
        ' result is empty.
        If Not pkSit.IsIn(InovarServices.EnsinoBasico.MatriculaService.SituacaoRematricula.Matricula,
                          InovarServices.EnsinoBasico.MatriculaService.SituacaoRematricula.Transferencia) Then

            Return " (" & desc.ToUpper & ")"
        Else

            If pkSitDisc <> InovarServices.EnsinoBasico.MatriculaService.SituacaoMatricula.Disciplina Then
                Return " (" & descDisc.ToUpper & ")"
            Else
                Return ""
            End If

        End If
    End Function

    ''' <summary>
    ''' Retorna erro de entre duas horas, null senão.
    ''' ATENCAO: AS REFERÊNCIAS estão trocadas de forma a conseguirmos mandar com datas a NULL quando não há erro!
    ''' </summary>
    Public Shared Function GetClockError(ByRef horaInicio As String, ByRef horaTermo As String) As String

        Dim message As List(Of String) = New List(Of String)

        ' Despite the names, these flags are True when the time is valid.
        Dim horaInicioError As Boolean = EHora(horaInicio)
        Dim horaTermoError As Boolean = EHora(horaTermo)

        If Not horaInicioError Then
            message.Add("Hora de início inválida.")
        End If

        If Not horaTermoError Then
            message.Add("Hora de termo inválida.")
        End If

        If horaInicioError Then
            If horaTermoError Then
                ' Only when both times are valid are they compared as times of day; equal times
                ' are allowed.
                If Date.Parse(horaInicio) > Date.Parse(horaTermo) Then
                    message.Add("Hora de início tem que ser menor ou igual à de termo.")
                End If
            End If
        End If

        ' With no problems, the joined list is an empty string; otherwise each message sits on its
        ' own line.
        Return String.Join(ControlChars.NewLine, message)

    End Function

    ''' <summary>
    ''' Ajuda a esta função com Nome, Utilizador e lista de tipos.
    ''' </summary>
    Public Shared Function ConstroiNomeUtilizadorParaLOGS() As String
        ' The text "id » username (types)" is cut to its first 50 characters, presumably for the
        ' log column width. For example, a long list of types is simply truncated.
        Dim us As SessionHelperUser = SessionHelper.GetFromSession().User
        Return Mid(StringExt.FormatWith("{0} » {1} ({2})",
                                        us.ID,
                                        us.Username,
                                        String.Join(", ", us.Tipos)
                                        ), 1, 50)
    End Function

    Public Shared Function ConstroiNomeUtilizadorParaLOGS(EnderecoIP As String) As String
        Dim us As SessionHelperUser = SessionHelper.GetFromSession().User
        ' Same format with the IP address first, and the same 50-character cut.
        Return Mid(StringExt.FormatWith("{0} » {1} » {2} ({3})",
                                        EnderecoIP,
                                        us.ID,
                                        us.Username,
                                        String.Join(", ", us.Tipos)
                                        ), 1, 50)
    End Function

    ''' <summary>
    ''' This overload takes its values from the caller rather than the session, and does not
    ''' truncate.
    ''' </summary>
    Public Shared Function ConstroiNomeUtilizadorParaLOGS(userID As String, userName As String, tipos As List(Of String)) As String
        Return StringExt.FormatWith("{0} » {1} ({2})",
                                        userID,
                                        userName,
                                        String.Join(", ", tipos)
                                        )
    End Function

#End Region

#Region "Lists"

    ''' <summary>
    ''' EF432P_2011-21. Segundo tarefa do XP. Organiza a lista de alunos em função da config da escola.
    ''' </summary>
    ''' <param name="students">Lista a ordenar</param>
    ''' <param name="name">Função onde está o nome do aluno</param>
    ''' <param name="number">Função onde está o número do aluno</param>
    ''' <param name="process">Função onde está o processo do aluno</param>
    Public Shared Sub SetStudentsSorted(Of T)(ByRef students As IEnumerable(Of T), name As Func(Of T, String), number As Func(Of T, Integer), process As Func(Of T, Integer))

        ' Reads the Ensino Básico configuration directly. Sorting priority is name, then process
        ' number, then class number.
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()

        If app.Config.OrdenarPautaAlfabeticamente Then

            ' The ByRef parameter is replaced by a new, sorted list; the caller's original
            ' sequence is not reordered in place.
            students = students.OrderBy(name).ToList

        ElseIf app.Config.NumPautaTurmaProcesso Then

            students = students.OrderBy(process).ToList

        Else

            students = students.OrderBy(number).ToList

        End If

    End Sub

    ''' <summary>
    ''' EF432P_2011-21. Segundo tarefa do XP. Organiza a lista de alunos em função da config da escola.
    ''' </summary>
    ''' <param name="students">Lista a ordenar</param>
    ''' <param name="name">Função onde está o nome do aluno</param>
    ''' <param name="number">Função onde está o número do aluno</param>
    ''' <param name="process">Função onde está o processo do aluno</param>
    Public Shared Sub SetStudentsSorted(Of T)(ByRef students As List(Of T),
                                              name As Func(Of T, String),
                                              number As Func(Of T, Integer),
                                              process As Func(Of T, Integer),
                                              app As InovarMais.Core.Shared.AppItem)

        Dim helper = ApplicationHelper.GetFromApplication

        ' Professional courses have their own configuration; every other app value uses the
        ' general one.
        If app = InovarMais.Core.Shared.AppItem.Profissional Then
            SetStudentsSorted(students, name, number, process, helper.Config_profissional.OrdenarPautaAlfabeticamente, helper.Config_profissional.NumPautaTurmaProcesso)
        Else
            SetStudentsSorted(students, name, number, process, helper.Config.OrdenarPautaAlfabeticamente, helper.Config.NumPautaTurmaProcesso)
        End If


    End Sub

    ''' <summary>
    ''' EF432P_2011-21. Segunda tarefa do XP. Organiza a lista de alunos em função da config da escola.
    ''' Supõe-se, por omissão, que este método apenas serve para EnsinoBásico.
    ''' </summary>
    ''' <param name="students">Lista a ordenar</param>
    ''' <param name="name">Função onde está o nome do aluno</param>
    ''' <param name="number">Função onde está o número do aluno</param>
    ''' <param name="process">Função onde está o processo do aluno</param>
    Public Shared Sub SetStudentsSorted(Of T)(ByRef students As List(Of T), name As Func(Of T, String), number As Func(Of T, Integer), process As Func(Of T, Integer))
        Dim helper = ApplicationHelper.GetFromApplication()
        SetStudentsSorted(students, name, number, process, helper.Config.OrdenarPautaAlfabeticamente, helper.Config.NumPautaTurmaProcesso)

    End Sub

    ''' <summary>
    ''' Devolve a lista ordenada em função de se a menção é para ordenar alfabéticamente a partir do nome, processo ou número, nesta ordem.
    ''' </summary>
    ''' <typeparam name="T">Tipo a ordenar</typeparam>
    ''' <param name="students">lista de lunos</param>
    ''' <param name="name">Propriedade do nome</param>
    ''' <param name="number">Propriedade do número</param>
    ''' <param name="process">Propriedade do processo</param>
    ''' <param name="alfab">Verdadeiro para ordenar alfabéticamente</param>
    ''' <param name="processo">Verdadeiro senão para ordenar por processo</param>
    Public Shared Sub SetStudentsSorted(Of T)(ByRef students As List(Of T),
                                              name As Func(Of T, String),
                                              number As Func(Of T, Integer),
                                              process As Func(Of T, Integer),
                                              alfab As Boolean,
                                              processo As Boolean)

        ' OrderBy is stable, so students with equal keys keep their previous relative order. alfab
        ' wins over processo when both are set.
        If alfab Then

            students = students.OrderBy(name).ToList

        ElseIf processo Then

            students = students.OrderBy(process).ToList

        Else

            students = students.OrderBy(number).ToList

        End If

    End Sub


#End Region


    ''' <summary>
    ''' Calcula o equivalente em minutos, num tempo de 24h.
    ''' </summary>
    Public Shared Function CalcularDiasParaMinutos(ByVal dias As Double) As Double
        ' 1440 minutes per day, so 1.5 days gives 2160.
        Return dias * 1440
    End Function

    ''' <summary>
    ''' Calcula o equivalente em dias num tempo de 24h
    ''' </summary>
    Public Shared Function CalcularMinutosParaDias(ByVal minutos As Double) As Double
        ' Rounded to two decimals with Math.Round's default midpoint-to-even rule. For example, 90
        ' minutes gives 0.0625, shown as 0.06.
        Return Math.Round(minutos / 1440, 2)
    End Function

#Region "BreakpointsPermanencia"

    ''' <summary>
    ''' Retorna TRUE se estivermos no período actual ou se estiver aberta para correcções administrativas,
    ''' ou Correcções Administrativas ainda está aberto = PkAno
    ''' False, senão.
    ''' </summary>
    ''' <param name="pkMatricula">Chave da Matrícula do aluno.</param>
    Public Shared Function CheckPermiteAverbamento(pkMatricula As Integer) As Boolean

        Dim helper As SessionHelper = SessionHelper.GetFromSession()
        Dim _bService As New InovarServices.DadosExtraTurmaService()
        Dim _clService As New InovarServices.EnsinoBasico.MatriculaService()

        Dim sem_bloq As Dictionary(Of InovarServices.EnsinoBasico.NivelEnsino, Boolean) = (
            New InovarServices.EnsinoBasico.TurmaServiceNovoLayout).VerificaNivelPelaMatricula(pkMatricula)
        ' When the matrícula's level flags mark AnoLectivo, permission is granted before any
        ' period lock is checked. The dictionary must contain this key and EFT, otherwise Item
        ' throws.
        Dim fleg As Boolean = sem_bloq.Item(InovarServices.EnsinoBasico.NivelEnsino.AnoLectivo)
        'Aprovado Fleg para PIEF
        If fleg Then Return True

        Dim PkTurma As Integer = _clService.Get_PKTurma(pkMatricula)

        Dim cfTurma As InovarDal.DataStructRegular.ConfigTurmaAvaliacao = DirectCast(_bService, InovarServices.IDadosExtraTurmaService).Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(PkTurma)

        'primeiro periodo
        If helper.AnoLectivo.Periodo = 1 Then
            ' A lock on the session's current period denies permission outright.
            If cfTurma.Bloquear1P Then
                Return False
            End If
        End If

        'segundo periodo
        If helper.AnoLectivo.Periodo = 2 Then
            If cfTurma.Bloquear2P Then
                Return False
            End If
        End If

        'terceiro periodo
        If helper.AnoLectivo.Periodo = 3 Then
            If cfTurma.Bloquear3P Then
                Return False
            End If
        End If

        Dim mUtilsService = New InovarServices.EnsinoBasico.MatriculasNovoLayoutService()

        ' Once no lock applies, permission also requires one of these: being in the third period,
        ' the student being in PIEF, or the EFT level flag. If none holds, the result is False.
        Dim fera As Boolean = helper.AnoLectivo.Periodo = 3
        Dim pief As Boolean = mUtilsService.CheckAlunoPIEF(pkMatricula)
        Dim eft As Boolean = sem_bloq.Item(InovarServices.EnsinoBasico.NivelEnsino.EFT)

        Return fera Or pief Or eft

    End Function

    ''' <summary>
    ''' Despite their names, kb holds 1024^2 and mb holds 1024^3; they are the upper limits of the
    ''' KB and MB bands. For example, 1536 bytes gives 1536/1024 = 1.5, shown as "1.50 KB" with
    ''' culture separators.
    ''' </summary>
    Public Shared Function FormatFileSize(ByVal size As Long) As String
        Dim block As Integer = 1024
        Dim kb As Double = block ^ 2
        Dim mb As Double = block ^ 3

        Try
            If size < block Then
                Dim By As String = size.ToString("D")
                Return By & " bytes"
            ElseIf size < kb Then
                Dim KBy As String = (size / block).ToString("N")
                Return KBy & " KB"
            ElseIf size < mb Then
                Dim MBy As String = (size / kb).ToString("N")
                Return MBy & " MB"
            Else
                Dim GBy As String = (size / mb).ToString("N")
                Return GBy & " GB"
            End If
        Catch
            ' Any formatting failure falls back to the raw byte count without a unit.
            Return size.ToString
        End Try

    End Function

    Public Shared Function GetFilesRecursive(path As String, Optional searchPattern As String = "*.*") As List(Of String)
        ' Results list:
        Dim result As List(Of String) = New List(Of String)
        ' A missing root gives an empty list rather than an exception.
        If Not IO.Directory.Exists(path) Then
            Return result
        End If
        ' Stack for pending directories:
        Dim stack As Stack(Of String) = New Stack(Of String)()
        stack.Push(path)
        ' Depth-first walk with an explicit stack instead of recursion. The files of each folder
        ' are added before its subfolders are visited, and exceptions from unreadable folders are
        ' not caught here.
        While (stack.Count > 0)
            ' Get directory's path and remove it from stack: 
            Dim dir As String = stack.Pop()
            result.AddRange(IO.Directory.GetFiles(dir, searchPattern))
            For Each dn In IO.Directory.GetDirectories(dir)
                stack.Push(dn)
            Next
        End While
        Return result
    End Function

#End Region

#Region "Tratamento de passagem de dados para a caracterização específico da escola"

    ''' <summary>
    ''' Devolve a informação relativa a esta instalação inecessária ao inicio da caracterização.
    ''' </summary>
    Public Shared Function GetInfoCaracterizacao(comLogoRodape As Boolean, carregarQuestionarios As Boolean) As GUICaracterizacao.AppHelper

        Dim appHelp As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim sessHelper As SessionHelper = SessionHelper.GetFromSession()

        ' Missing logo columns are replaced with a small white image because the characterisation
        ' screen refuses null images. Only the first row of the logo table is read.
        Dim imgEcola As Byte() = If(appHelp.Logo.GetFirstRow()("EscolaCentro") Is DBNull.Value, GetWhiteBMPInByteArray(), CType(appHelp.Logo.GetFirstRow()("EscolaCentro"), Byte()))
        Dim imgRodape As Byte() = If(appHelp.Logo.GetFirstRow()("Rodape") Is DBNull.Value, GetWhiteBMPInByteArray(), CType(appHelp.Logo.GetFirstRow()("Rodape"), Byte()))

        Dim aux As New GUICaracterizacao.AppHelper() With {
                .ImagemEcola = imgEcola,
                .ImagemRodape = imgRodape,
                .NomeEsolaImpressao = appHelp.Escola.NomeImpressao,
                .Morada = appHelp.Escola.Morada,
                .Telefone = appHelp.Escola.Telefone,
                .Fax = appHelp.Escola.Fax,
                .Email = appHelp.Escola.Email,
                .AnoLetivo = sessHelper.AnoLectivo.Inteiro,
                .AnoLetivoTexto = sessHelper.AnoLectivo.Texto,
                .TipoDeEnsino = Caracterizacao.Helpers.TipoDeEnsino.PorDefinir
            }

        ' Questionnaire ids are loaded only on request, since DaListaGuid queries every class for
        ' the year.
        If (carregarQuestionarios) Then
            aux.IDsQuestionariosUsados = DaListaGuid()
        End If

        Return aux

    End Function

    Public Shared Function DaListaGuid() As Dictionary(Of String, List(Of String))

        ' Maps each questionnaire id to the names of the classes that use it. Classes sharing a
        ' questionnaire are appended to the same list.
        Dim lista As New Dictionary(Of String, List(Of String))
        Dim turmaSerice As New InovarServices.EnsinoBasico.TurmaService()
        Dim DadosExtraTurma As New InovarServices.DadosExtraTurmaService()
        Dim listaTurmas As List(Of InovarServices.DALDTOs.DTOTurmas) =
            turmaSerice.DaListaTurmas(1, SessionHelper.GetFromSession().AnoLectivo.Inteiro)
        For Each turma As InovarServices.DALDTOs.DTOTurmas In listaTurmas
            Dim idQuestionario As String =
                DirectCast(DadosExtraTurma, InovarServices.IDadosExtraTurmaService) _
                .Get(Of InovarDal.DataStructRegular.ConfigTurmaCaracterizacao)(turma.PK_Turma).
                GetQuestionario()

            If lista.ContainsKey(idQuestionario) Then
                lista(idQuestionario).Add(turma.GetNomeTurmaComAno())
            Else
                lista(idQuestionario) = {turma.GetNomeTurmaComAno()}.ToList()
            End If
        Next

        ' Without the professional module, the GoTo skips straight to the Profij block, which
        ' always runs.
        If Not ApplicationHelper.GetFromApplication().Config.TemProfissional Then
            GoTo NaoTemProfissional
        End If

        Dim turmaServiceProfissional As New Profissional.TurmaService()
        Dim dalConf As New Profissional.Configuracao(Profissional.Configuracao.Columns.Fk_Escola, 1)
        Dim listaTurmasProfissional As List(Of InovarProfissionalDAL.DALDTOs.DTOTurmas) =
            turmaServiceProfissional.DaListaTurmasDisponiveis(1, SessionHelper.GetFromSession().AnoLectivo.Inteiro, 2,
                                                              dalConf.AnoCurricular123)

        ' All professional and Profij classes go under one fixed questionnaire key, with "Pro - "
        ' or "Profij - " prefixes; the key is created only if no regular class added it.
        If Not lista.ContainsKey("994DE5B7-023B-4505-A3C0-F2693879F9C9") Then
            lista("994DE5B7-023B-4505-A3C0-F2693879F9C9") = New List(Of String)
        End If

        For Each turma As InovarProfissionalDAL.DALDTOs.DTOTurmas In listaTurmasProfissional
            lista("994DE5B7-023B-4505-A3C0-F2693879F9C9").Add("Pro - " & turma.Ano_Turma)
        Next

        ' ---------------------- Para o PROFIJ

NaoTemProfissional:

        Dim uService As New InovarServices.InovarProfij.TurmasService

        Dim listaTurmasProfiji As List(Of InovarServices.DALDTOs.DTOTurmas) =
            uService.GetListOfTurmas(1, SessionHelper.GetFromSession().AnoLectivo.Inteiro)

        For Each turma As InovarServices.DALDTOs.DTOTurmas In listaTurmasProfiji

            If Not lista.ContainsKey("994DE5B7-023B-4505-A3C0-F2693879F9C9") Then
                lista("994DE5B7-023B-4505-A3C0-F2693879F9C9") = New List(Of String)
            End If

            lista("994DE5B7-023B-4505-A3C0-F2693879F9C9").Add("Profij - " & turma.AnoEscolar & " " & turma.NomeTurma)
        Next

        Return lista

    End Function

    Public Shared Function GetUserAndIp(ByVal user As String, ByVal ip As String) As String
        ' Delegates to the Ensino Básico UtilService with a limit of 50.
        Return InovarServices.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50)
    End Function

#End Region

#Region "Informação do Sistema"

    Public Shared Function GetOSInfo() As String

        ' Get OS version 
        If Not String.IsNullOrEmpty(OSInfo) Then Return OSInfo

        Try
            Dim os As New System.Management.ManagementObjectSearcher("SELECT Caption FROM Win32_OperatingSystem")
            Dim res = os.Get()
            ' If the query returns several objects, the last non-null Caption wins.
            For Each obj As System.Management.ManagementBaseObject In res
                If obj("Caption") IsNot Nothing Then
                    OSInfo = obj("Caption")
                End If
            Next
        Catch
            ' don't throw an exception
        End Try

        ' The cache keeps the untrimmed text and only the returned copy is trimmed. Any WMI
        ' failure leaves the result empty.
        Return OSInfo.Trim()
    End Function

    Public Shared Function GetMemoryInfo() As MemoryInfo
        Dim memInfo As New MemoryInfo()

        Try
            ' The searcher is created for Win32_ComputerSystem but its query is replaced with
            ' Win32_OperatingSystem before Get, so the memory figures come from the operating
            ' system class, which reports them in kilobytes.
            Dim Query As New System.Management.SelectQuery("Win32_ComputerSystem")
            Dim Scope As New System.Management.ManagementScope("\\" & Environment.MachineName & "\root\CIMV2")
            Using Searcher As New System.Management.ManagementObjectSearcher(Scope, Query)

                Query = New System.Management.SelectQuery("Win32_OperatingSystem")
                Searcher.Query = Query

                Using results As System.Management.ManagementObjectCollection = Searcher.Get()
                    For Each mObj As System.Management.ManagementObject In results
                        Using mObj
                            memInfo.TotalPhysicalMemory = mObj.Properties("TotalVisibleMemorySize").Value
                            memInfo.FreePhysicalMemory = mObj.Properties("FreePhysicalMemory").Value
                            memInfo.FreeVirtualMemory = mObj.Properties("FreeVirtualMemory").Value
                            memInfo.TotalVirtualMemorySize = mObj.Properties("TotalVirtualMemorySize").Value
                        End Using
                    Next
                End Using
            End Using
        Catch
            ' don't throw an exception
        End Try

        ' On failure, or if no object is returned, every property stays 0.
        Return memInfo

    End Function

    ''' <summary>
    ''' Plain holder for the four WMI memory counters filled by GetMemoryInfo.
    ''' </summary>
    Public Class MemoryInfo
        Public Property TotalPhysicalMemory() As Long
        Public Property FreePhysicalMemory() As Long
        Public Property FreeVirtualMemory() As Long
        Public Property TotalVirtualMemorySize() As Long
    End Class

#End Region

#Region "Correcção de Pautas"

    ''' <summary>
    ''' Função que determina a Situação principal da matrícula/disciplina do aluno
    ''' </summary>
    ''' <param name="sitMatriculaId">pk da situação de matrícula do aluno</param>
    ''' <returns>Retorna a pk da situação considerada principal para na correcção das pautas ser aceite</returns>
    Public Shared Function GetMainSituationBetweenRegistryAndDiscipline(sitMatriculaId As Integer) As SituacaoAlunoPrimaria

        ' A normal enrolment (Matricula) defers to the discipline's situation; any other enrolment
        ' situation is itself the main one.
        If sitMatriculaId = InovarServices.EnsinoBasico.MatriculaService.SituacaoRematricula.Matricula Then
            Return SituacaoAlunoPrimaria.Disciplina
        End If

        Return SituacaoAlunoPrimaria.Matricula

    End Function

    Public Enum SituacaoAlunoPrimaria
        Matricula
        Disciplina
    End Enum

#End Region

#Region "Url Windows"

    Public Shared Function ToQueryString(request As Object, Optional separator As String = ",") As String

        If (request Is Nothing) Then
            Throw New ArgumentNullException("request")
        End If

        ' Get all properties on the object
        Dim properties = request.[GetType]().GetProperties() _
                                            .Where(Function(x) x.CanRead) _
                                            .Where(Function(x) x.GetValue(request, Nothing) IsNot Nothing) _
                                            .ToDictionary(Function(x) x.Name, Function(x) x.GetValue(request, Nothing))

        ' Get names for all IEnumerable properties (excl. string)
        Dim propertyNames = properties _
            .Where(Function(x) Not (TypeOf x.Value Is String) AndAlso TypeOf x.Value Is IEnumerable) _
            .Select(Function(x) x.Key) _
            .ToList()

        ' Concat all IEnumerable properties into a comma separated string
        For Each key In propertyNames
            ' The element type comes from the first generic argument, or from the array element
            ' type for arrays.
            Dim valueType = properties(key).GetType()
            Dim valueElemType = If(valueType.IsGenericType,
                                       valueType.GetGenericArguments()(0),
                                       valueType.GetElementType())

            ' Only collections of primitives or strings are flattened. For example, Ids = {1, 2}
            ' becomes "1,2" with the default separator. Other collections keep their object and
            ' end up as its ToString text.
            If (valueElemType.IsPrimitive OrElse valueElemType Is GetType(String)) Then
                Dim enumerable = TryCast(properties(key), IEnumerable)

                properties(key) = String.Join(separator, enumerable.Cast(Of Object)())
            End If
        Next

        ' Concat all key value pairs into a string separated by ampersand
        Return String.Join("&", properties.Select(Function(x) Uri.EscapeDataString(x.Key) & "=" & Uri.EscapeDataString(x.Value.ToString())))
    End Function

#End Region

#Region "Destaques"

    Public Shared Function GetDestaques() As Destaques.SeccaoDeDestaquesDaAplicacao

        Dim lectivo As New InovarServices.EnsinoBasico.AnoLectivoService
        Dim ano_activo As Integer = lectivo.GetAnoLectivoActivo(1)
        ' The persistence key combines the active school year, read with argument 1, and the fixed
        ' app name, so each year has its own highlights section.
        Dim Chave As String = MenuDestaquesVM.GeraChave(ano_activo, "InovarAlunos")

        Dim D As Destaques.SeccaoDeDestaquesDaAplicacao = InovarServices.NewModelPersistence.DeSerializeModel(Of Destaques.SeccaoDeDestaquesDaAplicacao)(Chave)
        ' When nothing has been saved yet, a fresh section for the year is returned; it is not
        ' persisted here.
        If D Is Nothing Then D = New Destaques.SeccaoDeDestaquesDaAplicacao(ano_activo, "InovarAlunos")
        Return D

    End Function

#End Region

#Region "Importação Repetidos"

    ''' <summary>
    ''' Verifica se uma variável String é considerada um número sem casas decimais. Usado em IMPORT REPETIDOS
    ''' </summary>
    Public Shared Function VerificaCamposInteirosDataGrid(ByVal Valor As String) As Boolean
        Dim IntDummy As Integer

        ' Integer.TryParse rejects empty text, decimals and values beyond Int32.
        If Not Integer.TryParse(Valor, IntDummy) Then
            Return False
        End If

        Return True
    End Function

#End Region

#Region "Momentos de Avaliação"

    Public Shared Function GetDatasPeriodoAtivo_Profissional(escolaUsaSemestres As Boolean, momentoHelper As MomentosDeAvaliacaoHelper) As Tuple(Of Date, Date)

        ' Semester-based dates are used only when the school uses semesters and the helper has a
        ' configuration; otherwise the session's period dates apply.
        If escolaUsaSemestres AndAlso momentoHelper.HasConfig() Then
            Return momentoHelper.GetInicioMomentoAtivoFimProximo()
        Else
            Return GetDatasPeriodoAtivo_Profissional_Normal()
        End If

    End Function

    Public Shared Function GetInicioAnoLetivo_Profissional(escolaUsaSemestres As Boolean, momentoHelper As MomentosDeAvaliacaoHelper) As Date

        If escolaUsaSemestres AndAlso momentoHelper.HasConfig() Then
            Return momentoHelper.GetPrimeiroMomento().Inicio.Date
        Else
            ' Without semesters, the year starts at the first period's start date from the
            ' session.
            Return SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInicio1Periodo.Date
        End If

    End Function

    Public Shared Function GetDatasPeriodoAtivo_Profissional(idTurma As Integer) As Tuple(Of Date, Date)

        ' Same choice, but decided per class through MomentosAvaliacaoHelper.
        If InovarServices.Semestres.MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(idTurma, InovarMais.Core.Shared.AppItem.Profissional) Then
            Return InovarServices.Semestres.MomentosAvaliacaoHelper.GetInicioMomentoAtivoFimProximo(idTurma, InovarMais.Core.Shared.AppItem.Profissional)
        Else
            Return GetDatasPeriodoAtivo_Profissional_Normal()
        End If

    End Function

    Private Shared Function GetDatasPeriodoAtivo_Profissional_Normal() As Tuple(Of Date, Date)
        Dim helpalele As SessionHelper = SessionHelper.GetFromSession()
        ' Each period runs from its start date to the day before the next period starts. The third
        ' period ends on 31 August of the year after AnoLectivoInteiro. Any other active period
        ' value returns Nothing, which callers must check.
        Select Case helpalele.AnoLectivoProfissional.AnoLectivoPeriodoActivo
            Case 1
                Return New Tuple(Of Date, Date)(helpalele.AnoLectivoProfissional.AnoLectivoInicio1Periodo.Date,
                                                helpalele.AnoLectivoProfissional.AnoLectivoInicio2Periodo.AddDays(-1).Date)
            Case 2
                Return New Tuple(Of Date, Date)(helpalele.AnoLectivoProfissional.AnoLectivoInicio2Periodo.Date,
                                                helpalele.AnoLectivoProfissional.AnoLectivoInicio3Periodo.AddDays(-1).Date)
            Case 3
                Return New Tuple(Of Date, Date)(helpalele.AnoLectivoProfissional.AnoLectivoInicio3Periodo.Date,
                                                New Date(helpalele.AnoLectivoProfissional.AnoLectivoInteiro + 1, 8, 31).Date)
            Case Else
                Return Nothing
        End Select
    End Function

#End Region

#Region "Truncar textos para Chrome"

    ''' <summary>
    ''' Truncar um texto para um tamanho máximo, mas que contenha todas as linhas inteiras.
    ''' Em combinação com a propriedade wrap = soft, é utilizado para produzir texto que não rebente
    ''' com a limitação da viewstate = SizeMaxField = 64.000 e também com a limitação conhecida de que
    ''' o display de caixas de texto é abatido por volta dos 32.000 caracteres, seja pelo SO, Network Card, etc...
    ''' RELATCH - Para o Chrome SizeMaxField = 2.000.000 CARACTERES. A novidade é a definição de uma constante para ser usada na proxima vesão desta funçao.
    ''' </summary>
    ''' <param name="Texto">Texto a truncar, com os caracteres de fim de linha</param>
    ''' <param name="tamanhoMaximo">Tamanho máximo para o texto retornado. Valor --> 2 milhões. O limite inferior é fixo.</param>
    Public Shared Function TruncaTextoParaChrome(Texto As String, Optional tamanhoMaximo As Integer = 2000) As String
        ' Sizes accepted by IsBetween(1, 15000) are used as given; anything else, including the 2
        ' million mentioned in the summary, falls back to LimiteTamanhoTextoChrome.
        Dim size_max As Integer = If(tamanhoMaximo.IsBetween(1, 15000), tamanhoMaximo, LimiteTamanhoTextoChrome) 'Se estiver entre 1 e 15000 ... 

        Dim n_linhas As Integer = Texto.Split(ControlChars.Cr).Length
        ' Each carriage-return-separated line adds one to the measured size, for example to
        ' account for its line break.
        Dim tamanho_actual As Integer = Texto.Length + n_linhas
        If tamanho_actual > size_max Then
            ' The cut length never exceeds the text itself. The last five characters of the budget
            ' are replaced by "(...)", so a 2100-character text with the default limit returns
            ' 1995 characters plus the marker, exactly 2000.
            If size_max > Texto.Length Then size_max = Texto.Length
            Return Texto.Substring(0, size_max - 5) & "(...)"
        Else
            Return Texto
        End If
    End Function

#End Region

#Region "Microando"

    Public Shared Function GeraRelatorioErros(Titulo As String, Erros As String) As IO.Stream

        ' Null arguments become a default title and an empty body, so the report always renders.
        If IsNothing(Titulo) Then Titulo = "Erros"
        If IsNothing(Erros) Then Erros = ""
        Dim resultStream As IO.Stream
        Dim dtAux As DataTable = New DataTable
        dtAux.Columns.Add("Tipo", GetType(String))
        dtAux.Columns.Add("Processo", GetType(Integer))
        dtAux.Columns.Add("Nome", GetType(String))
        dtAux.Columns.Add("Observacoes", GetType(String))

        ' The whole error text goes into the Observacoes column of a single row; the other columns
        ' get placeholder values.
        dtAux.Rows.Add("", 0, "", Erros)
        dtAux.AcceptChanges()

        ' The report is disposed right after export; the exported PDF stream is returned to the
        ' caller, who owns it.
        Using report = New EB068_Relatorio_Erros_Texto()
            report.Database.Tables(0).SetDataSource(dtAux)
            report.SetFormula(Of String)("Titulo", Titulo)
            resultStream = report.ExportToStream(ExportFormatType.PortableDocFormat)
        End Using

        Return resultStream

    End Function

#End Region

#Region "Ler Portugal"

    ''' <summary>
    ''' A ideia é, independentemente da app em que nos encontrarmos, obter o path sem o ruido depois do inicial.wgx...
    ''' </summary>
    ''' <returns>Retorna uma string com o path da dada aplicação</returns>
    Public Shared Function GetMyPath() As String
        Dim returnValue As String
        ' The whole URL is lowercased first, so the result is lowercase too. A current HTTP
        ' request is required.
        Dim OriginalPath As String = System.Web.HttpContext.Current().Request.Url.OriginalString.ToLower

        If OriginalPath.Contains("route") Then
            returnValue = Split(OriginalPath, "route")(0)
        ElseIf OriginalPath.Contains("inicial.wgx") Then
            returnValue = Split(OriginalPath, "inicial.wgx")(0)
        Else
            returnValue = OriginalPath
        End If

        Return returnValue

    End Function

#End Region

End Class
