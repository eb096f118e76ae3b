' Bus message carrying a CEF flag, a course key and a name, all set once in the constructor and
' exposed through read-only properties.
Namespace Msg
Public Class CriouCurriculo2Ciclo
    Inherits InovarMais.Core.Bus.MessageBase

    Public Sub New(source As String, cef As Boolean, pkCurso As Integer, nome As String)
        MyBase.New(source)
        _CEF = cef
        _PK_Curso = pkCurso
        _Nome = nome
    End Sub

    ''' <summary>
    ''' Three backing fields declared in one statement; nothing is checked, so Nome may be Nothing.
    ''' </summary>
    Private _CEF As Boolean, _PK_Curso As Integer, _Nome As String
    Public ReadOnly Property CEF() As Boolean
        Get
            Return _CEF
        End Get
    End Property
    Public ReadOnly Property PK_Curso() As Integer
        Get
            Return _PK_Curso
        End Get
    End Property
    Public ReadOnly Property Nome() As String
        Get
            Return _Nome
        End Get
    End Property
End Class
End Namespace
