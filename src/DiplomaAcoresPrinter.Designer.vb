Partial Class DiplomaAcoresPrinter
    Inherits MilaLia.Core.Web.UserControlBase

End Class
