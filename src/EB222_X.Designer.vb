Partial Class EB222_X
    Inherits ButtonTelerik


End Class
