Imports System.ComponentModel
Imports System.IO
Imports InovarMais.Core.Bus
Imports InovarMais.Core.Shared

Namespace InovarMais.Core.Web

    ''' <summary>
    ''' Base of the program's panels: a user control of the forms framework that knows its session, the
    ''' message bus and how to hand a finished file to the host.
    ''' </summary>
    Public Class UserControlBase
        Inherits Gizmox.WebGUI.Forms.UserControl
        Implements IIdentityible

        ''' <summary>The message bus of the program.</summary>
        Protected ReadOnly Property Bus As MessageBus
            Get
                Return MessageBus.Instance
            End Get
        End Property

        ''' <summary>The id of the user session the panel belongs to.</summary>
        Public ReadOnly Property SessionId As String
            Get
                Return If(_sessionId, Sessions.CurrentSessionId())
            End Get
        End Property

        ''' <summary>As a handler of bus messages, it receives those of its own session.</summary>
        Public ReadOnly Property Identity As String Implements IIdentityible.Identity
            Get
                Return SessionId
            End Get
        End Property

        ''' <summary>True while the panel is being built by a designer rather than run.</summary>
        Public ReadOnly Property IsInDesignMode As Boolean
            Get
                Return DesignMode OrElse LicenseManager.UsageMode = LicenseUsageMode.Designtime
            End Get
        End Property

        Public Sub SendFile(ByVal content As Byte(), ByVal fileName As String, Optional ByVal tipo As DownloadContentType = DownloadContentType.PDF)
            Downloads.SaveDownload(content, fileName, tipo)
        End Sub

        Public Sub SendFile(ByVal content As Stream, ByVal fileName As String, Optional ByVal tipo As DownloadContentType = DownloadContentType.PDF)
            Downloads.SaveDownload(content, fileName, tipo)
        End Sub

        ''' <summary>Hands the file at the path to the host under the file name.</summary>
        Public Sub SendFile(ByVal path As String, ByVal fileName As String, Optional ByVal tipo As DownloadContentType = DownloadContentType.PDF)
            Downloads.SaveDownload(File.ReadAllBytes(path), fileName, tipo)
        End Sub

        Private ReadOnly _AsyncWork As New AsyncWork

        ''' <summary>
        ''' Runs the work away from the UI thread; when the work has called SetAsyncTaskAsFinished,
        ''' the follow-up runs on the UI thread. After timeOutSeconds the warning is shown once.
        ''' </summary>
        Public Sub StartAsyncTask(ByVal work As Action, ByVal followUp As Action, Optional ByVal timeOutSeconds As Integer = 300, Optional ByVal warning As String = "", Optional ByVal uiCulture As System.Globalization.CultureInfo = Nothing)
            _AsyncWork.Start(work, followUp, timeOutSeconds, warning, uiCulture)
        End Sub

        ''' <summary>As StartAsyncTask, the work getting the argument.</summary>
        Public Sub StartAsyncTask(ByVal work As Action(Of Object), ByVal argument As Object, ByVal followUp As Action, Optional ByVal timeOutSeconds As Integer = 300, Optional ByVal warning As String = "", Optional ByVal uiCulture As System.Globalization.CultureInfo = Nothing)
            _AsyncWork.Start(Sub() work(argument), followUp, timeOutSeconds, warning, uiCulture)
        End Sub

        ''' <summary>Said by the work of StartAsyncTask when it is done: the follow-up may run.</summary>
        Public Sub SetAsyncTaskAsFinished()
            _AsyncWork.SetFinished()
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            If Not IsInDesignMode Then Style.Styler.Apply(Me)
            MyBase.OnLoad(e)
        End Sub

    End Class

End Namespace
