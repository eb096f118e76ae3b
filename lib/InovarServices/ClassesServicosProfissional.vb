' Service classes of the professional reports, each declared here once (Partial) so that every class
' and namespace that the callers name exists, also where no other file adds a member to it.
Namespace InovarProfissionalDAL.DAL
    Partial Public Class TurmaService
    End Class
    Partial Public Class CursoService
    End Class
    Partial Public Class ImpressoesService
    End Class
    Partial Public Class MatriculaService
    End Class
    Partial Public Class HabilitacaoService
    End Class
    Partial Public Class ProvasRecuperacaoService
    End Class
    Partial Public Class FCTService
    End Class
    Partial Public Class ImpressoesServiceNew
    End Class
    Partial Public Class ImpressoesServiceNew2
    End Class
    Partial Public Class AlunoService
    End Class
    Partial Public Class CursoServiceNew
    End Class
    Partial Public Class MatriculaServiceNew
    End Class
    Partial Public Class ProfessorService
    End Class
    Partial Public Class ProfessorWebServise
    End Class
    Partial Public Class ModuloService
    End Class
    Partial Public Class ImagensService
    End Class
    Partial Public Class EmpresaService
    End Class
    Partial Public Class FSEService
    End Class
End Namespace

Namespace InovarProfissionalDAL.DALDTOs
End Namespace

Namespace InovarServices.Profissional
    Partial Public Class P019
    End Class
    Partial Public Class P037
    End Class
End Namespace

Namespace InovarServices.GLOBAL_.Profissional
End Namespace

Namespace InovarServices.GLOBAL_.DALDTOsProfissional
End Namespace

Namespace InovarServices.DALDTOs
End Namespace

Namespace InovarServices
End Namespace

Namespace InovarServices.EnsinoBasico
    Partial Public Class ImpressoesService
    End Class
End Namespace

