' Bus message carrying the integer passed as IDNovoCurso, read back through the read-only
' idNovoCurso property.
Namespace Msg.MenuCursoProfissional

Public Class CriouCurso
    Inherits InovarMais.Core.Bus.MessageBase

    Public Sub New(Source As String, IDNovoCurso As Integer)
        MyBase.New(Source)
        ' Here IDNovoCurso is the parameter; it hides the same-named property because VB names
        ' ignore case.
        _idNovoCurso = IDNovoCurso
    End Sub

    Private _idNovoCurso As Integer
    Public ReadOnly Property idNovoCurso() As Integer
        Get
            Return _idNovoCurso
        End Get
    End Property
End Class

End Namespace
