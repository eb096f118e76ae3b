' Defines message types that components exchange over the InovarMais bus. Each class derives from
' MessageBase and hands its source string to the base constructor. Most carry a small payload that
' is fixed at construction and read back through properties. Receivers tell the events apart by
' the message's type; AlteraComboEscolaGrupos carries nothing but that type and its source.
Imports InovarMais.Core.Bus
Imports InovarServices.DALDTOs

Namespace Msg
#Region "NOVO TELERIK 3.0"

    ''' <summary>
    ''' Carries a list of nullable dates, a list of strings and an integer id; the lists are kept as
    ''' the same references the caller passed, so changes the sender makes afterwards are seen
    ''' through the read-only properties.
    ''' </summary>
    Public Class ActualizaDatasProposta
        Inherits MessageBase

        Private _DatasProposta As List(Of Date?)
        Private _Fundamentos As List(Of String)
        Private _idFichaApoio As Integer

        Public Sub New(source As String, DatasProposta As List(Of Date?), Fundamentos As List(Of String), idFichaApoio As Integer)
            MyBase.New(source)
            _DatasProposta = DatasProposta
            _idFichaApoio = idFichaApoio
            _Fundamentos = Fundamentos
        End Sub

        Public ReadOnly Property DatasProposta As List(Of Date?)
            Get
                Return _DatasProposta
            End Get
        End Property

        Public ReadOnly Property Fundamentos As List(Of String)
            Get
                Return _Fundamentos
            End Get
        End Property

        Public ReadOnly Property idFichaApoio As Integer
            Get
                Return _idFichaApoio
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Unlike AlterouEpocaApoios, the dto property has a setter, so a handler can replace the
    ''' payload after the message is built.
    ''' </summary>
    Public Class AdicionaNovaEpocaApoios
        Inherits MessageBase

        Private _dto As DtoEpocas

        Public Sub New(source As String, k As DtoEpocas)
            MyBase.New(source)
            _dto = k
        End Sub

        Public Property dto As DtoEpocas
            Get
                Return _dto
            End Get
            Set(value As DtoEpocas)
                _dto = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Has no payload beyond the source, so a handler can only react to the message's arrival and
    ''' type.
    ''' </summary>
    Public Class AlteraComboEscolaGrupos
        Inherits MessageBase

        Public Sub New(source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlterouEpocaApoios
        Inherits MessageBase

        Private _dto As DtoEpocas

        Public Sub New(source As String, epocas As DtoEpocas)
            MyBase.New(source)
            _dto = epocas
        End Sub

        Public ReadOnly Property DTO As DtoEpocas
            Get
                Return _dto
            End Get
        End Property
    End Class

    Public Class CriarNovaCategoriaDificuldade
        Inherits MessageBase

        Private _idcategoria As Integer
        Private _categoria As String

        Public Sub New(source As String, idcategoria As Integer, categoria As String)
            MyBase.New(source)
            _categoria = categoria
            _idcategoria = idcategoria
        End Sub

        Public ReadOnly Property idcategoria As Integer
            Get
                Return _idcategoria
            End Get
        End Property

        Public ReadOnly Property categoria As String
            Get
                Return _categoria
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The list of integer ids is stored by reference; an empty or Nothing list is passed through
    ''' unchanged.
    ''' </summary>
    Public Class ImprimeRelatorioApoiosPorTurma
        Inherits MessageBase

        Private _LIDTurmas As List(Of Integer)

        Public Sub New(source As String, lIDTurmas As List(Of Integer))
            MyBase.New(source)
            _LIDTurmas = lIDTurmas
        End Sub

        Public ReadOnly Property LIDTurmas As List(Of Integer)
            Get
                Return _LIDTurmas
            End Get
        End Property
    End Class

    ''' <summary>
    ''' ShowReportButtons starts with the constructor's showReports value and stays writable for
    ''' handlers.
    ''' </summary>
    Public Class SelecionouExternosSecundarioMenuExames
        Inherits MessageBase

        Private _ShowReportButtons As Boolean

        Public Sub New(source As String, showReports As Boolean)
            MyBase.New(source)
            _ShowReportButtons = showReports
        End Sub

        Public Property ShowReportButtons As Boolean
            Get
                Return _ShowReportButtons
            End Get
            Set(value As Boolean)
                _ShowReportButtons = value
            End Set
        End Property
    End Class
#End Region
End Namespace
