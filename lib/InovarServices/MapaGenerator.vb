Namespace InovarServices

    ''' <summary>The generator of the EQAVET indicator tables: the kinds of document it writes.</summary>
    Public Class MapaGenerator

        Public Enum docType
            Excel
        End Enum

    End Class

End Namespace
