' Holds the data that describes one report: its code, name, full name, menu code, visibility, a
' sensitive-data flag, a professional flag and an IAmReportButton. The constructor takes all of
' these values at once and stores each one through its property. No member checks or transforms
' the values, so whatever is passed, including Nothing, is kept as given.
#Region " imports "

Imports InovarMais.Core.Web

#End Region

Public Class Relatorio

#Region " properties "

    Public Property Codigo() As String
        Get
            Return m_Codigo
        End Get
        Set(ByVal value As String)
            m_Codigo = value
        End Set
    End Property

    Public Property Nome() As String
        Get
            Return mNome
        End Get
        Set(ByVal value As String)
            mNome = value
        End Set
    End Property

    Public Property Printer() As IAmReportButton
        Get
            Return mPrinter
        End Get
        Set(ByVal value As IAmReportButton)
            mPrinter = value
        End Set
    End Property

    Public Property Visivel() As Boolean
        Get
            Return mVisivel
        End Get
        Set(ByVal value As Boolean)
            mVisivel = value
        End Set
    End Property

    Public Property Cod_Menu() As Int32
        Get
            Return mcod_Menu
        End Get
        Set(ByVal value As Int32)
            mcod_Menu = value
        End Set
    End Property

    Public Property FullName() As String
        Get
            Return mFullName
        End Get
        Set(ByVal value As String)
            mFullName = value
        End Set
    End Property

    Public Property DadosSensiveis() As Boolean
        Get
            Return DadosSensiveis_
        End Get
        Set(ByVal value As Boolean)
            DadosSensiveis_ = value
        End Set
    End Property

    Public Property _ReportProfissional As Boolean

#End Region

#Region " atributos "

    ''' <summary>
    ''' These are the backing fields for the explicit properties above, whose getters and setters
    ''' read and write them without any check.
    ''' </summary>
    Private m_Codigo As String
    Private mNome As String
    Private mPrinter As IAmReportButton
    Private mVisivel As Boolean
    Private mcod_Menu As Int32
    Private mFullName As String
    Private DadosSensiveis_ As Boolean

#End Region

#Region " construtores "

    ''' <summary>
    ''' Each argument goes to the property of the matching name by position. Because dadosSensiveis
    ''' and ReportProfissional are adjacent Booleans, a call site that swaps them still compiles.
    ''' </summary>
    Public Sub New(ByVal Codigo As String,
                   ByVal Nome As String,
                   ByVal printer As IAmReportButton,
                   ByVal visivel As Boolean,
                   ByVal codMenu As Int32,
                   ByVal fullname As String,
                   ByVal dadosSensiveis As Boolean,
                   ByVal ReportProfissional As Boolean)

        Me.Codigo = Codigo
        Me.Nome = Nome
        Me.Printer = printer
        Me.Visivel = visivel
        Me.Cod_Menu = codMenu
        Me.FullName = fullname
        Me.DadosSensiveis = dadosSensiveis

        ' _ReportProfissional is an auto-implemented property, so unlike the others it has no
        ' declared backing field and is assigned directly.
        _ReportProfissional = ReportProfissional

    End Sub

#End Region

End Class
