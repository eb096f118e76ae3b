Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Public Module StringExtensions

        ''' <summary>First and last name of a full name, each word capitalised: "ANA MARIA SILVA" gives "Ana Silva".</summary>
        <Extension>
        Public Function ReduzNomeEColocaPriLetraMaiuscula(ByVal nome As String) As String
            If String.IsNullOrWhiteSpace(nome) Then Return ""
            Dim pt As New CultureInfo("pt-PT")
            Dim partes = nome.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim reduzido = If(partes.Length > 1, partes(0) & " " & partes(partes.Length - 1), partes(0))
            Return pt.TextInfo.ToTitleCase(reduzido.ToLower(pt))
        End Function

        ''' <summary>The whole number written in the text; 0 when it is none (a decimal text included).</summary>
        <Extension>
        Public Function CInteger(ByVal text As String) As Integer
            Return CInteger(CObj(text), 0)
        End Function

        ''' <summary>The value as a whole number; ifCant when it is Nothing, DBNull, blank or no whole number.</summary>
        Public Function CInteger(ByVal value As Object, Optional ByVal ifCant As Integer = 0) As Integer
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ifCant
            If TypeOf value Is Integer Then Return CInt(value)
            Dim result As Integer
            If Integer.TryParse(Convert.ToString(value, CultureInfo.CurrentCulture).Trim(), result) Then Return result
            Return ifCant
        End Function

    End Module

End Namespace
