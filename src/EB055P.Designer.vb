Partial Class EB055P
    Inherits ButtonTelerik

End Class
