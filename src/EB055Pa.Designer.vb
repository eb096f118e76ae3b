Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.Extensoes
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL.DAL


Partial Class EB055Pa
    Inherits ButtonTelerik

End Class
