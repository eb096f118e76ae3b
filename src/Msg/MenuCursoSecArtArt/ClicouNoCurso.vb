' Bus message holding a single course key set by the constructor and read-only; sibling Msg
' namespaces define their own ClicouNoCurso classes.
Imports InovarMais.Core.Bus

Namespace Msg.MenuCursoSecArtArt

    Public Class ClicouNoCurso
        Inherits InovarMais.Core.Bus.MessageBase

        Public Sub New(Source As String, pkCurso As Integer)
            MyBase.New(Source)
            _PK_Curso = pkCurso
        End Sub

        Private _PK_Curso As Integer
        Public ReadOnly Property PK_Curso() As Integer
            Get
                Return _PK_Curso
            End Get
        End Property

    End Class
End Namespace
