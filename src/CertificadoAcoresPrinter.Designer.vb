Partial Class CertificadoAcoresPrinter
    Inherits MilaLia.Core.Web.UserControlBase

End Class
