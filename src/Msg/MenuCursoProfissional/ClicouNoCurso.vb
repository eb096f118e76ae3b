' Bus message carrying a course key, three turma keys, an AnoLectivo integer and a name, all
' stored once in the constructor and exposed read-only. Unlike the ClicouNoCurso classes in the
' other Msg namespaces, it has no nivel-ensino key.
Namespace Msg.MenuCursoProfissional
Public Class ClicouNoCurso
    Inherits InovarMais.Core.Bus.MessageBase

    Public Sub New(source As String, pkCurso As Integer, pkTurma1 As Integer, pkTurma2 As Integer, pkTurma3 As Integer, anoLectivo As Integer, nome As String)
        MyBase.New(source)
        _PK_Curso = pkCurso
        _PK_Turma1 = pkTurma1
        _PK_Turma2 = pkTurma2
        _PK_Turma3 = pkTurma3
        _AnoLectivo = anoLectivo
        _Nome = nome
    End Sub

    Private _PK_Curso As Integer
    ''' <summary>
    ''' The three turma keys are kept in the positions the caller passes them; nothing here checks
    ''' that they differ or are non-zero.
    ''' </summary>
    Private _PK_Turma1 As Integer
    Private _PK_Turma2 As Integer
    Private _PK_Turma3 As Integer
    Private _AnoLectivo As Integer
    Private _Nome As String

    Public ReadOnly Property PK_Curso() As Integer
        Get
            Return _PK_Curso
        End Get
    End Property
    Public ReadOnly Property PK_Turma1() As Integer
        Get
            Return _PK_Turma1
        End Get
    End Property
    Public ReadOnly Property PK_Turma2() As Integer
        Get
            Return _PK_Turma2
        End Get
    End Property
    Public ReadOnly Property PK_Turma3() As Integer
        Get
            Return _PK_Turma3
        End Get
    End Property
    Public ReadOnly Property AnoLectivo() As Integer
        Get
            Return _AnoLectivo
        End Get
    End Property
    Public ReadOnly Property Nome() As String
        Get
            Return _Nome
        End Get
    End Property
End Class
End Namespace
