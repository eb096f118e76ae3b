''' <summary>
''' Holds one pupil's school-transport record for an enrolment: pupil and enrolment ids, an order
''' number, the pupil's name and the reason picked for a school pass. The reason starts at SemMotivo
''' (0), whose Description is "--". Values 1 to 5 carry readable Description texts. A string
''' property, also named OutroMotivo and starting empty, sits beside the enum value labelled
''' "Outro".
''' </summary>
Public Class DadosAmbitoServicoTransporteEscolar

    Public Enum MotivosPasseEscolar
        <System.ComponentModel.Description("--")> SemMotivo = 0
        <System.ComponentModel.Description("Reside a menos de 3Km do estabelecimento de ensino (sem refeitório)")> ResideMenos3Km = 1
        <System.ComponentModel.Description("Reside a menos de 4Km do estabelecimento de ensino (com refeitório)")> ResideMenos4Km = 2
        <System.ComponentModel.Description("Frequenta o curso noturno (não tendo sido obrigatoriamente deslocado de curso diurno para frequência de curso noturno)")> FrequentaCursoNoturno = 3
        <System.ComponentModel.Description("Reside nas áreas servidas por transportes urbanos e suburbanos das regiões de Lisboa e Porto (exceto alunos do ensino básico)")> ResideAreasTransportesLisboaPorto = 4
        <System.ComponentModel.Description("Outro")> OutroMotivo = 5
    End Enum

    Public Property IdAluno As Integer
    Public Property IdMatricula As Integer

    Public Property NumeroOrdem As Integer

    'Para guardar a informação do aluno correspondente
    Public Property NomeAluno As String

    Public Property OpcaoMotivo As MotivosPasseEscolar = MotivosPasseEscolar.SemMotivo

    Public Property OutroMotivo As String = ""

End Class
