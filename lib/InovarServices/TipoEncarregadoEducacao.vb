Imports System.Drawing

Namespace InovarServices.Enums

    ''' <summary>The kind of guardian of a student (column tipo of the guardian).</summary>
    Public Enum TipoEncarregadoEducacao
        Proprio = 9
    End Enum

End Namespace

Namespace InovarServices

    Partial Public Module Extensions

        ''' <summary>The image held in the base64 text, scaled (keeping its proportions) to fit maxSize.</summary>
        Public Function TryResizeImage(ByVal base64 As String, ByVal maxSize As Integer) As Image
            Return InovarMais.Core.Extensions.StringExtMore.TryResizeImage(base64, maxSize)
        End Function

    End Module

End Namespace
