Partial Class DiplomaAcoresPrinter
    Inherits InovarMais.Core.Web.UserControlBase

End Class
