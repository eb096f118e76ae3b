' Defines bus messages about a class within a numbered block, each built on MessageBase with the
' sender's source string. The click and search messages carry the block number, the class name as
' text, a UI Control and lists of teacher ids. The fix message carries only the block number.
' Constructors keep the given list and Control references as they are, and every property has a
' setter, so a handler can read or replace any of them after the message is built.
Imports InovarMais.Core.Bus
Imports InovarMais.Core.Shared
Imports Gizmox.WebGUI.Forms

Namespace Msg
    ''' <summary>
    ''' Sent for a click on a class in a block. It holds the block, the class name, the control
    ''' involved and a list of teacher ids.
    ''' </summary>
    Public Class ClicouTurmaBloco
        Inherits MessageBase

        Private _Bloco As Integer
        Private _Turma As String
        ''' <summary>
        ''' The Control passed in, kept by reference so a handler can act on the same UI element.
        ''' </summary>
        Private _C As Control
        Private _lProfessores As List(Of Integer)

        ''' <summary>
        ''' lProfessores is stored as the caller's own list, so later changes to that list show
        ''' through LProfessores.
        ''' </summary>
        Sub New(ByVal source As String, ByVal lProfessores As List(Of Integer), ByVal bloco As Integer, ByVal turma As String, ByVal c As Control)
            MyBase.New(source)
            _lProfessores = lProfessores
            _Bloco = bloco
            _Turma = turma
            _C = c
        End Sub

        Public Property C As Control
            Get
                Return _C
            End Get
            Set(value As Control)
                _C = value
            End Set
        End Property

        Public Property Turma As String
            Get
                Return _Turma
            End Get
            Set(ByVal value As String)
                _Turma = value
            End Set
        End Property

        Public Property Bloco As Integer
            Get
                Return _Bloco
            End Get
            Set(ByVal value As Integer)
                _Bloco = value
            End Set
        End Property

        Public Property LProfessores As List(Of Integer)
            Get
                Return _lProfessores
            End Get
            Set(ByVal value As List(Of Integer))
                _lProfessores = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Carries only the block number. Its setter lets a handler change the value after the message
    ''' is sent.
    ''' </summary>
    Public Class FixouTurmaBloco
        Inherits MessageBase

        Private _Bloco As Integer

        Public Property Bloco As Integer
            Get
                Return _Bloco
            End Get
            Set(ByVal value As Integer)
                _Bloco = value
            End Set
        End Property

        Sub New(ByVal source As String, ByVal bloco As Integer)
            MyBase.New(source)
            _Bloco = bloco
        End Sub
    End Class

    ''' <summary>
    ''' Has the same shape as ClicouTurmaBloco plus a second teacher id list, used when searching
    ''' for compatible classes.
    ''' </summary>
    Public Class ProcuraTurmaCompativeis
        Inherits MessageBase

        Private _Bloco As Integer
        Private _Turma As String
        Private _C As Control
        Private _lProfessores As List(Of Integer)
        ''' <summary>
        ''' Second list of teacher ids, kept separate from _lProfessores and stored by reference in
        ''' the same way.
        ''' </summary>
        Private _lProfessoresTempo As List(Of Integer)

        ''' <summary>
        ''' Arguments map one-to-one onto the fields. lProfessoresTempo goes to LProfessoresTempo
        ''' and is distinct from lProfessores.
        ''' </summary>
        Sub New(ByVal source As String, ByVal lProfessores As List(Of Integer), ByVal lProfessoresTempo As List(Of Integer), _
                ByVal bloco As Integer, ByVal turma As String, _
                ByVal c As Control)
            MyBase.New(source)
            _lProfessores = lProfessores
            _Bloco = bloco
            _Turma = turma
            _lProfessoresTempo = lProfessoresTempo
            _C = c
        End Sub

        Public Property C As Control
            Get
                Return _C
            End Get
            Set(value As Control)
                _C = value
            End Set
        End Property

        Public Property Turma As String
            Get
                Return _Turma
            End Get
            Set(ByVal value As String)
                _Turma = value
            End Set
        End Property

        Public Property Bloco As Integer
            Get
                Return _Bloco
            End Get
            Set(ByVal value As Integer)
                _Bloco = value
            End Set
        End Property

        Public Property LProfessores As List(Of Integer)
            Get
                Return _lProfessores
            End Get
            Set(ByVal value As List(Of Integer))
                _lProfessores = value
            End Set
        End Property

        Public Property LProfessoresTempo As List(Of Integer)
            Get
                Return _lProfessoresTempo
            End Get
            Set(ByVal value As List(Of Integer))
                _lProfessoresTempo = value
            End Set
        End Property

    End Class
End Namespace
