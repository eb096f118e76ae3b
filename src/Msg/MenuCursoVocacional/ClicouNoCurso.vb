' Bus message carrying a course key and a nivel-ensino key, both read-only once built. Other Msg
' namespaces declare classes also named ClicouNoCurso, so the namespace is what tells them apart.
Imports InovarMais.Core.Bus

Namespace Msg.MenuCursoVocacional
    Public Class ClicouNoCurso
        Inherits InovarMais.Core.Bus.MessageBase

        ''' <summary>
        ''' Both keys are stored unchecked, so 0 or negative values pass through unchanged.
        ''' </summary>
        Public Sub New(Source As String, pkCurso As Integer, pkNivelEnsino As Integer)
            MyBase.New(Source)
            _PK_Curso = pkCurso
            _PK_NivelEnsino = pkNivelEnsino
        End Sub

        Private _PK_Curso As Integer
        Private _PK_NivelEnsino As Integer
        Public ReadOnly Property PK_Curso() As Integer
            Get
                Return _PK_Curso
            End Get
        End Property

        Public ReadOnly Property PK_NivelEnsino() As Integer
            Get
                Return _PK_NivelEnsino
            End Get
        End Property

    End Class
End Namespace
