Namespace InovarProfissionalDAL.DALDTOs

    ''' <summary>Keys of profissional.componenteformacao that the reports test: OPF is the technical training component (key 3).</summary>
    Public Enum ComponenteFormacao
        OPF = 3
    End Enum

End Namespace
