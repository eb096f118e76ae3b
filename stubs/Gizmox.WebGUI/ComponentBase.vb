' Stand-in for the Gizmox.WebGUI web forms framework: the base types of every component.

Namespace Gizmox.WebGUI.Forms

    Public Interface ComponentBase
        Inherits IDisposable
    End Interface

    Public Interface Component
        Inherits ComponentBase
    End Interface

End Namespace
