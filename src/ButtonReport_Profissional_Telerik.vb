''' <summary>
''' Adds a settable original button name to the Telerik report button.
''' </summary>
Public Class ButtonReport_Profissional_Telerik
    Inherits ButtonTelerik


    Public Property NomeOriginalBotao As String

End Class
