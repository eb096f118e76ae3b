Namespace InovarMais.Core.Shared

    ''' <summary>
    ''' The program's databases. Each name is the name of a connection string in the settings file
    ''' (connectionStrings section); see SQL.GetConnectionString.
    ''' </summary>
    Public Enum BdItem
        Inovar
        Identificacao
        Alunos
        Regulares
        Profissional
        InovarProfissional
        Pessoal
        Dados
        DadosPessoais
        EncarregadoEducacao
        Encarregado_Educacao
        Encarregado
        Enc_Educacao
        EncEducador
        EncEducacao
        EncEdu
        MoradaEncEdu
        Morada
        MatriculaEncEducacao
        InovarSISO
        InovarGestor
        InovarDL
        Dl54_
        Dinamica
        DBPSP
        BDGalmelioExternalDatabases
    End Enum

End Namespace
