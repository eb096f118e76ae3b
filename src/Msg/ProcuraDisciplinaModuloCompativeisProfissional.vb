Imports InovarMais.Core.Bus
Imports InovarMais.Core.Shared
Imports Gizmox.WebGUI.Forms

Namespace Msg
    ''' <summary>
    ''' Same shape as ProcuraTurmaCompativeis, but it carries student id lists and a
    ''' DisciplinaModulo string in place of teachers and a class.
    ''' </summary>
    Public Class ProcuraDisciplinaModuloCompativeisProfissional
        Inherits MessageBase

        ''' <summary>
        ''' Block number kept as given by the constructor; neither the constructor nor the Bloco
        ''' setter checks its range.
        ''' </summary>
        Private _Bloco As Integer
        Private _DisciplinaModulo As String
        ''' <summary>
        ''' Holds whatever Control the sender passed, possibly Nothing; this class only stores the
        ''' reference and never uses it itself.
        ''' </summary>
        Private _C As Control
        ''' <summary>
        ''' Both lists are stored by reference, not copied, so changes the sender makes after
        ''' construction are seen by anyone reading the message.
        ''' </summary>
        Private _lAlunos As List(Of Integer)
        Private _lAlunosTempo As List(Of Integer)

        ''' <summary>
        ''' LAlunos and LAlunosTempo have the same type, so swapped arguments still compile. Keep
        ''' LAlunos before LAlunosTempo.
        ''' </summary>
        Sub New(ByVal source As String, ByVal lAlunos As List(Of Integer), ByVal lAlunosTempo As List(Of Integer), _
                ByVal bloco As Integer, ByVal DisciplinaModulo As String, _
                ByVal c As Control)
            ' Only source goes to the base class; every other argument is kept in this class's own
            ' fields.
            MyBase.New(source)
            _lAlunos = lAlunos
            _Bloco = bloco
            _DisciplinaModulo = DisciplinaModulo
            _lAlunosTempo = lAlunosTempo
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

        Public Property DisciplinaModulo As String
            Get
                Return _DisciplinaModulo
            End Get
            Set(ByVal value As String)
                _DisciplinaModulo = value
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

        ''' <summary>
        ''' The getter hands out the stored list itself, so a receiver that adds or removes ids
        ''' changes it for every other holder.
        ''' </summary>
        Public Property LAlunos As List(Of Integer)
            Get
                Return _lAlunos
            End Get
            Set(ByVal value As List(Of Integer))
                _lAlunos = value
            End Set
        End Property

        ''' <summary>
        ''' Every property setter here accepts any value, including Nothing, so a receiver can
        ''' replace a field after the message was built.
        ''' </summary>
        Public Property LAlunosTempo As List(Of Integer)
            Get
                Return _lAlunosTempo
            End Get
            Set(ByVal value As List(Of Integer))
                _lAlunosTempo = value
            End Set
        End Property

    End Class
End Namespace
