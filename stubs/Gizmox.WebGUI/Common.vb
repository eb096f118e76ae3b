' Stand-in for the Gizmox.WebGUI web forms framework: the interfaces of Gizmox.WebGUI.Common.

Namespace Gizmox.WebGUI.Common.Interfaces

    ''' <summary>An event sent by the client to a component.</summary>
    Public Interface IEvent
        ReadOnly Property Type As String
    End Interface

    ''' <summary>A component registered in its context.</summary>
    Public Interface IRegisteredComponent
    End Interface

    ''' <summary>The context of a control: the web request the program runs in.</summary>
    Public Interface IContext
        ReadOnly Property HttpContext As System.Web.HttpContext
        ReadOnly Property Server As System.Web.HttpServerUtility
    End Interface

End Namespace

Namespace Gizmox.WebGUI.Forms

    ''' <summary>The context of the running program: the current web request (HttpContext.Current).</summary>
    Public Class VWGContext
        Implements Gizmox.WebGUI.Common.Interfaces.IContext

        Private Shared ReadOnly mobjCurrent As New VWGContext()

        Public Shared ReadOnly Property Current As VWGContext
            Get
                Return mobjCurrent
            End Get
        End Property

        Public ReadOnly Property HttpContext As System.Web.HttpContext Implements Gizmox.WebGUI.Common.Interfaces.IContext.HttpContext
            Get
                Return System.Web.HttpContext.Current
            End Get
        End Property

        Public ReadOnly Property Server As System.Web.HttpServerUtility Implements Gizmox.WebGUI.Common.Interfaces.IContext.Server
            Get
                Dim objHttpContext As System.Web.HttpContext = System.Web.HttpContext.Current
                If objHttpContext Is Nothing Then Return Nothing
                Return objHttpContext.Server
            End Get
        End Property

    End Class

    ''' <summary>An action the client runs for a component; kept as given.</summary>
    Public Class RegisteredClientAction

        Private Sub New(objComponent As Object, strId As String, arrArguments As Object())
            Me.Component = objComponent
            Me.Id = strId
            Me.Arguments = arrArguments
        End Sub

        Public Shared Function CreateWithId(objComponent As Object, strId As String, arrArguments As Object()) As RegisteredClientAction
            Return New RegisteredClientAction(objComponent, strId, arrArguments)
        End Function

        Public ReadOnly Property Component As Object

        Public ReadOnly Property Id As String

        Public ReadOnly Property Arguments As Object()

    End Class

    ''' <summary>The validation of a text box: a pattern, its message and the characters allowed; kept as given.</summary>
    Public Class TextBoxValidation

        Public Sub New(strValidationMask As String, strInvalidMessage As String, strValidChars As String)
            Me.ValidationMask = strValidationMask
            Me.InvalidMessage = strInvalidMessage
            Me.ValidChars = strValidChars
        End Sub

        Public ReadOnly Property ValidationMask As String

        Public ReadOnly Property InvalidMessage As String

        Public ReadOnly Property ValidChars As String

    End Class

End Namespace

Namespace Gizmox.WebGUI.Forms.VisualEffects

    ''' <summary>A visual effect of a control; drawn only by a browser, so it keeps its values.</summary>
    Public MustInherit Class VisualEffect
    End Class

    Public Class BorderRadiusVisualEffect
        Inherits VisualEffect

        Public Sub New(intRadius As Integer)
            Me.Radius = intRadius
        End Sub

        Public ReadOnly Property Radius As Integer

    End Class

End Namespace
