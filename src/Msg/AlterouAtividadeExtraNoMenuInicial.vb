' Message carrying the idAluno, idAtividade and anoLetivo integers, with its source string passed
' to the MessageBase constructor.
Imports InovarMais.Core.Bus

Namespace Msg
Public Class AlterouAtividadeExtraNoMenuInicial
    Inherits MessageBase

    Public Property idAluno As Integer
    Public Property idAtividade As Integer
    Public Property anoLetivo As Integer

    ''' <summary>
    ''' idAtividade comes before idAluno here, unlike the property order, so positional callers must
    ''' follow this signature.
    ''' </summary>
    Public Sub New(source As String, idAtividade As Integer, idAluno As Integer, anoLetivo As Integer)
        MyBase.New(source)
        Me.idAluno = idAluno
        Me.idAtividade = idAtividade
        Me.anoLetivo = anoLetivo
    End Sub
End Class
End Namespace
