' Message classes for the bus, each built from a source string that goes to MessageBase.
' AlterouDadosActa tells whether an acta is new. NovaActaSelecionada carries the selected acta's
' key. ActaCriada and EliminouTurma carry nothing else, so the type itself is the signal.
Namespace Msg

    Public Class AlterouDadosActa
        Inherits InovarMais.Core.Bus.MessageBase
        ''' <summary>
        ''' Set only in the constructor and exposed read-only, so the value cannot change once the
        ''' message exists.
        ''' </summary>
        Private _NovaActa As Boolean
        Public Sub New(ByVal source As String, ByVal nova As Boolean)
            MyBase.New(source)
            _NovaActa = nova
        End Sub

        Public ReadOnly Property NovaActa As Boolean
            Get
                Return _NovaActa
            End Get
        End Property
    End Class

    Public Class ActaCriada
        Inherits InovarMais.Core.Bus.MessageBase
        Public Sub New(source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class NovaActaSelecionada
        Inherits InovarMais.Core.Bus.MessageBase

        ''' <summary>
        ''' Fixed at construction like the flag above, so every receiver reads the same key.
        ''' </summary>
        Private _PK_Acta As Integer

        Public Sub New(source As String, pkActa As Integer)
            MyBase.New(source)
            _PK_Acta = pkActa
        End Sub

        Public ReadOnly Property PK_Acta As Integer
            Get
                Return _PK_Acta
            End Get
        End Property
    End Class

    Public Class EliminouTurma
        Inherits InovarMais.Core.Bus.MessageBase
        Public Sub New(source As String)
            MyBase.New(source)
        End Sub

    End Class
End Namespace
