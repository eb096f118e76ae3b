' Bus message carrying two visibility flags, MostraCombos and MostraAlunos, fixed at construction
' and read-only afterwards.
Namespace Msg
Public Class ChangeVisibilityHeaderState
    Inherits InovarMais.Core.Bus.MessageBase

    Public Sub New(source As String, ByVal _AlteraMostraCombos As Boolean, ByVal _AlteraMostraAluno As Boolean)
        ' Source resolves to the lowercase source parameter because VB names ignore case.
        MyBase.New(Source)
        _MostraCombos = _AlteraMostraCombos
        _MostraAlunos = _AlteraMostraAluno
    End Sub
    Private _MostraCombos As Boolean
    Private _MostraAlunos As Boolean

    Public ReadOnly Property MostraCombos() As Boolean
        Get
            Return _MostraCombos
        End Get
    End Property

    Public ReadOnly Property MostraAlunos() As Boolean
        Get
            Return _MostraAlunos
        End Get
    End Property

End Class
End Namespace
