Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Public Module EnumExtensions

        ''' <summary>The text of the value's Description attribute, or its name when it has none.</summary>
        <Extension>
        Public Function GetDescription(ByVal value As [Enum]) As String
            ' Nothing gives an empty string rather than an exception.
            If value Is Nothing Then Return String.Empty
            Dim field = value.GetType().GetField(value.ToString())
            ' Combined flags or numbers with no named member have a ToString such as "3" or "A, B"
            ' that matches no field, so that text is returned as it is.
            If field Is Nothing Then Return value.ToString()
            Dim attr = DirectCast(Attribute.GetCustomAttribute(field, GetType(DescriptionAttribute)), DescriptionAttribute)
            Return If(attr Is Nothing, value.ToString(), attr.Description)
        End Function

    End Module

End Namespace

Namespace InovarMais.Core.Extensions.Enums

    ''' <summary>Enums.GetDescription(value): the same as value.GetDescription().</summary>
    Public Module Descriptions

        Public Function GetDescription(ByVal value As [Enum]) As String
            ' Forwards to the extension, so both spellings give the same text.
            Return EnumExtensions.GetDescription(value)
        End Function

    End Module

End Namespace
