Imports System.ComponentModel

Namespace InovarServices.EnsinoBasico

    ''' <summary>
    ''' Levels of teaching. The value is the key of the level in table nivelensino; names that
    ''' share a value are other spellings of the same level.
    ''' </summary>
    Public Enum NivelEnsino
        <Description("Pré-Escolar")> PreEscolar = 1
        <Description("Pré-Escolar")> Pre = 1
        <Description("Pré-Escolar")> Pre_Escolar = 1
        <Description("Jardim de Infância")> JardimInfancia = 1
        <Description("1.º Ciclo")> PrimeiroCiclo = 2
        <Description("1.º Ciclo")> Primeiro_Ciclo = 2
        <Description("2.º Ciclo")> SegundoCiclo = 3
        <Description("3.º Ciclo")> TerceiroCiclo = 4
        <Description("Ensino Secundário")> Secundario = 5
        <Description("Ensino Secundário")> EnsinoSecundario = 5
        <Description("Ensino Secundário")> Ensino_Secundario = 5
        <Description("Ensino Profissional")> Profissional = 6
        <Description("Ensino Profissional")> EnsinoProfissional = 6
        <Description("Ensino Profissional")> Ensino_Profissional = 6
        <Description("Cursos Profissionais")> CursosProfissionais = 6
        <Description("Cursos de Educação e Formação")> CEF = 7
        <Description("Ensino Vocacional")> Vocacional = 8
        <Description("Ensino Vocacional")> EnsinoVocacional = 8
        <Description("Vocacional Intensificado")> VocacionalIntensificado = 9
        <Description("Cursos EFA")> CursoEFA = 10
        <Description("Cursos EFA")> Cursos_EFA = 10
        <Description("Educação e Formação de Técnicos")> EFT = 11
        <Description("Percursos Curriculares Alternativos")> PCA = 12
        <Description("Cursos de Especialização Tecnológica")> CET = 13
        <Description("TEIP")> TEIP = 14
        <Description("Ensino Recorrente")> EnsinoRecorrente = 15
        <Description("Atividades de Enriquecimento Curricular")> AtividadesExtraCurriculares = 16
        <Description("Ano Letivo")> AnoLectivo = 17
        <Description("Creche")> Creche = 18
        <Description("Ensino Básico")> EnsinoBasico = 19
        <Description("Ensino Básico")> Basico = 19
        <Description("Ensino Básico (1.º e 2.º anos)")> Primario = 20
        <Description("Elementar")> Elementar = 26
    End Enum

End Namespace
