Partial Class EB221_X
    Inherits ButtonReport


End Class
