' Defines bus messages about classes, summaries, files and users, each passing its source string
' to MessageBase. Most carry no data and serve only as signals. The others hold values fixed at
' construction behind read-only properties, except ShowNotification and UploadedFile, whose
' properties can also be set. Object arguments such as list view items, stream dictionaries and
' membership users are kept as the same references the sender passed.
Imports InovarMais.Core.Bus
Imports InovarMais.Core.Shared

Namespace Msg
    ''' <summary>
    ''' Carries a notification text and an integer left, both settable after construction.
    ''' </summary>
    Public Class ShowNotification
        Inherits MessageBase
        Public Sub New(ByVal source As String, message As String, left As Integer)
            MyBase.New(source)
            Me.message = message
            Me.left = left
        End Sub
        Public Property message As String
        Public Property left As Integer
    End Class

    ''' <summary>
    ''' Signal-only messages follow. Each carries nothing but its source.
    ''' </summary>
    Public Class SumarioAlterado
        Inherits MessageBase
        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class SumariosAulasLimpos
        Inherits MessageBase
        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    ''' <summary>
    ''' The constructor argument turmafutura is stored and exposed as TurmaSeleccionada. Desbloqueia
    ''' and the list view item come back unchanged through read-only properties.
    ''' </summary>
    Public Class TurmaAlterada
        Inherits MessageBase

        Private _itemLV As Gizmox.WebGUI.Forms.ListViewItem
        Private _Desbloqueia As Boolean
        Private _TurmaSeleccionada As Integer
        Public Sub New(ByVal source As String, ByVal item As Gizmox.WebGUI.Forms.ListViewItem, desbloqueia As Boolean, turmafutura As Integer)
            MyBase.New(source)
            _itemLV = item
            _Desbloqueia = desbloqueia
            _TurmaSeleccionada = turmafutura
        End Sub
        Public ReadOnly Property lvitem As Gizmox.WebGUI.Forms.ListViewItem
            Get
                Return _itemLV
            End Get
        End Property
        Public ReadOnly Property Desbloqueia() As Boolean
            Get
                Return _Desbloqueia
            End Get
        End Property

        Public ReadOnly Property TurmaSeleccionada() As Integer
            Get
                Return _TurmaSeleccionada
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same fields and constructor as TurmaAlterada, kept as a separate type so handlers can
    ''' subscribe to it on its own.
    ''' </summary>
    Public Class TurmaAlteradaSecundario
        Inherits MessageBase

        Private _itemLV As Gizmox.WebGUI.Forms.ListViewItem
        Private _Desbloqueia As Boolean
        Private _TurmaSeleccionada As Integer
        Public Sub New(ByVal source As String, ByVal item As Gizmox.WebGUI.Forms.ListViewItem, desbloqueia As Boolean, turmafutura As Integer)
            MyBase.New(source)
            _itemLV = item
            _Desbloqueia = desbloqueia
            _TurmaSeleccionada = turmafutura
        End Sub
        Public ReadOnly Property lvitem As Gizmox.WebGUI.Forms.ListViewItem
            Get
                Return _itemLV
            End Get
        End Property
        Public ReadOnly Property Desbloqueia() As Boolean
            Get
                Return _Desbloqueia
            End Get
        End Property
        Public ReadOnly Property TurmaSeleccionada() As Integer
            Get
                Return _TurmaSeleccionada
            End Get
        End Property
    End Class

    Public Class AlterouDocentesDaTurma
        Inherits MessageBase
        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class


    Public Class RefrescarTurmas
        Inherits MessageBase
        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class MigrouTurmaParaAnoLectivoCorrente
        Inherits MessageBase
        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class


    ''' <summary>
    ''' The four-argument constructor leaves PKEscola at the Integer default 0. Only the
    ''' five-argument overload sets it.
    ''' </summary>
    Public Class RefrescaNomeEEscolaDaTurma
        Inherits MessageBase

        Public Sub New(ByVal source As String, ByVal escola As String, ByVal ano As String, ByVal turma As String)
            MyBase.New(source)
            _Escola = escola
            _Ano = ano
            _Turma = turma
        End Sub

        ''' <summary>
        ''' Stores the school key as well as the three text values, which are otherwise stored the
        ''' same way as in the shorter constructor.
        ''' </summary>
        Public Sub New(ByVal source As String, ByVal escola As String, ByVal ano As String, ByVal turma As String, ByVal pkEscola As Integer)
            MyBase.New(source)
            _PKEscola = pkEscola
            _Escola = escola
            _Ano = ano
            _Turma = turma
        End Sub

        Public ReadOnly Property PKEscola() As Integer
            Get
                Return _PKEscola
            End Get
        End Property

        Public ReadOnly Property Escola() As String
            Get
                Return _Escola
            End Get
        End Property

        Public ReadOnly Property Ano() As String
            Get
                Return _Ano
            End Get
        End Property

        Public ReadOnly Property Turma() As String
            Get
                Return _Turma
            End Get
        End Property

        Private _PKEscola As Integer
        Private _Escola As String
        Private _Ano As String
        Private _Turma As String
    End Class

    ''' <summary>
    ''' Passes a dictionary of named streams plus a key. The constructor assigns through the
    ''' properties, and this class neither reads nor closes the streams.
    ''' </summary>
    Public Class UploadedFile
        Inherits MessageBase

        Sub New(ByVal source As String, ByVal file As Dictionary(Of String, System.IO.Stream), ByVal key As String)
            MyBase.New(source)
            myFile = file
            myKey = key
        End Sub

        Public Property myFile() As Dictionary(Of String, System.IO.Stream)
            Get
                Return _myFile
            End Get
            Set(ByVal value As Dictionary(Of String, System.IO.Stream))
                _myFile = value
            End Set
        End Property
        Private _myFile As Dictionary(Of String, System.IO.Stream)


        Public Property myKey() As String
            Get
                Return _myKey
            End Get
            Set(ByVal value As String)
                _myKey = value
            End Set
        End Property
        Private _myKey As String

    End Class

    ''' <summary>
    ''' Holds the membership user given at construction, readable but not replaceable afterwards.
    ''' </summary>
    Public Class AdicionouUtilizador
        Inherits MessageBase

        Private _user As System.Web.Security.MembershipUser
        Public ReadOnly Property user() As System.Web.Security.MembershipUser
            Get
                Return _user
            End Get
        End Property

        Sub New(ByVal source As String, ByVal user As System.Web.Security.MembershipUser)
            MyBase.New(source)
            _user = user
        End Sub
    End Class

    ''' <summary>
    ''' Carries a module id that is set once in the constructor and exposed read-only.
    ''' </summary>
    Public Class AlterouModuloVocacionalSelecionadoPrePrint
        Inherits MessageBase

        Private _PK_ModuloVocacional As Integer
        Public ReadOnly Property PK_ModuloVocacional() As Integer
            Get
                Return _PK_ModuloVocacional
            End Get
        End Property

        Sub New(ByVal source As String, ByVal pkModuloVocacional As Integer)
            MyBase.New(source)
            _PK_ModuloVocacional = pkModuloVocacional
        End Sub
    End Class


End Namespace
