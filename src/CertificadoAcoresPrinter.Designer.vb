Partial Class CertificadoAcoresPrinter
    Inherits InovarMais.Core.Web.UserControlBase

End Class
