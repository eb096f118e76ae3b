''' <summary>
''' Adds a settable original button name to the Crystal report button.
''' </summary>
Public Class ButtonReport_Profissional
    Inherits ButtonReport


    Public Property NomeOriginalBotao As String

End Class
