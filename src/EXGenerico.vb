' Provides a general report button whose content comes from a caller-supplied Configuracao. The
' constructor fills in defaults on that object and disables the button when no generator is given.
' It then registers Print as the click action. Print calls the generator, passes its bytes to
' AddContent, and publishes them with the configured file name, extension and content type. The
' _send flag decides whether the result is sent, and whatever PublishWithFileName returns is kept
' in PDF.
Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico
Imports i9.Services.AtividadesExtra

Public Class EXGenerico
    Inherits ButtonTelerik_v2
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Holds the caller's own Configuracao object, so the defaults set in the constructor also
    ''' appear in the caller's instance.
    ''' </summary>
    Private _conf As Configuracao


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New(config As Configuracao)
        ' Defaults to the label "EX", an Excel tooltip and the Excel button style.
        Me.New(config, "EX", "Exportar para Excel", "BtReportExcel_Style")
    End Sub

    Public Sub New(config As Configuracao, TextoBotao As String, ToolTip As String, CustomTemplate As String)
        MyBase.New()
        ' In design mode nothing is configured and no click action is registered.
        If Not MyBase.IsInDesignMode Then
            ButtonText = TextoBotao
            ButtonToolTip = ToolTip
            SetCustomTemplate(CustomTemplate)
            _conf = config

            If _conf Is Nothing OrElse _conf.Gerador Is Nothing Then
                ' A missing config or generator leaves the button disabled, because Print
                ' dereferences both.
                Me.Enabled = False
            End If

            If _conf IsNot Nothing Then
                ' Blank names get defaults: for example, NomeFicheiro "  " becomes "Relatorio",
                ' and an empty ExtensaoFicheiro becomes ".pdf".
                _conf.NomeFicheiro = If(String.IsNullOrWhiteSpace(_conf.NomeFicheiro), "Relatorio", _conf.NomeFicheiro)
                _conf.ExtensaoFicheiro = If(String.IsNullOrWhiteSpace(_conf.ExtensaoFicheiro), ".pdf", _conf.ExtensaoFicheiro)
                ' A Tipo value outside DownloadContentType falls back to PDF.
                _conf.Tipo = If([Enum].IsDefined(GetType(InovarMais.Core.Shared.DownloadContentType), _conf.Tipo), _conf.Tipo, InovarMais.Core.Shared.DownloadContentType.PDF)
            End If
            SetActionToPrintClick(AddressOf Print)
        End If
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' This button reports an empty short name.
            Return ""
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' The dictionary is returned with no entries at all.
            Dim r As New System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean)
            Return r
        End Get
    End Property

    Private Sub Print()
        AddContent(_conf.Gerador.Invoke)
        ' The value that PublishWithFileName returns for the given _send is what PDF exposes
        ' afterwards.
        _pdf = PublishWithFileName(_send, _conf.NomeFicheiro, _conf.Tipo, _conf.ExtensaoFicheiro)
    End Sub

    ''' <summary>
    ''' Set by the caller; Gerador produces the report bytes each time Print runs.
    ''' </summary>
    Public Class Configuracao

        Public Property NomeFicheiro As String
        Public Property ExtensaoFicheiro As String
        Public Property Tipo As InovarMais.Core.Shared.DownloadContentType
        Public Property Gerador As System.Func(Of Byte())

    End Class
End Class
