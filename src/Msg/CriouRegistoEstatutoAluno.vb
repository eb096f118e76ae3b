' Bus message carrying three integer ids (aluno, matricula, matriz) as auto-properties that stay
' writable after construction.
Imports InovarMais.Core.Bus

Namespace Msg
Public Class CriouRegistoEstatutoAluno
    Inherits InovarMais.Core.Bus.MessageBase

    Public Property myIdAluno As Integer

    Public Property myIdMatricula As Integer

    Public Property myIdMatriz As Integer

    ''' <summary>
    ''' Assignment order does not matter; each id lands in its own property.
    ''' </summary>
    Public Sub New(source As String, idAluno As Integer, idMatricula As Integer, idMatriz As Integer)
        MyBase.New(source)
        Me.myIdMatriz = idMatriz
        Me.myIdAluno = idAluno
        Me.myIdMatricula = idMatricula
    End Sub
End Class
End Namespace
