' Declares an empty public class that adds no members of its own.
Imports InovarMais.Core
Imports InovarMais.Core.Web

Public Class MyForm
    
End Class
