' Holds per-session values as plain read/write properties, and all but two members only store what
' callers assign. Collections, DTOs and IDs are kept here between calls; this class does not fill
' or clear them. GetIdTurmaPeloAnoLetivo resolves a class ID from three parallel year/ID slot
' pairs. NomeAnoDoProfissional takes a number as text and returns a description built from it and
' the application configuration.
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices.DALDTOs
Imports Telerik.Reporting

Public Class SessionHelperReportProfissional
    ''' <summary>
    ''' Starts as an empty list, so callers can add to it at once. The other collection properties
    ''' start as Nothing until assigned.
    ''' </summary>
    Public Property Reporting_Cronograma_ListaModulos As New List(Of DTOCronogramaModulo)
    Public Property Reporting_Cronograma_Nome_Disciplina As String
    Public Property Reporting_Cronograma_Nome_Docente As String

    Public Property Reporting_IDCargo_Professor_Profissional As Integer
    Public Property Reporting_Nome_CargoProfessor_Profissional As String

    Public Property Reporting_Horarios_UmaDataSemana As Date

    Public Property Reporting_FK_Disciplina_ParaFaltas As Integer
    Public Property Reporting_FK_OfertaTurno_ParaFaltas As Integer

    Public Property Reporting_FK_Modulo_Aval_Classificacoes As Integer

    Public Property Reporting_Actas_IDActaSeleccionadaDC As Integer
    Public Property Reporting_Actas_ActaDireccaoTurma As Boolean
    Public Property Reporting_Actas_ActaDireccaoTurmaCanUseWord As Boolean
    Public Property Reporting_Actas_IDActaSeleccionadaDT As Integer

    Public Property Reporting_FK_MatriculaAlunoPAP As Integer
    Public Property Reporting_NomeAluno_MatriculaAlunoPAP As String
    Public Property Reporting_ProcessoAluno_MatriculaAlunoPAP As Integer


    Public Property Reporting_MatriculaAlunoFCT_MenuAssiduidade As DTOAlunosFCT

    Public Property Reporting_FK_ProtocoloEmpresaSeleccionada As Integer
    Public Property Reporting_FK_MatriculaAlunoFCT As Integer
    Public Property Reporting_FK_AlunosFK_TurmasFCTEmpresas As Dictionary(Of Integer, Integer)
    Public Property Reporting_FK_Aluno_FK_TurmaFCTEmpresas As Dictionary(Of Integer, Integer)
    Public Property Reporting_FK_EmpresaSeleccionada As Integer

    Public Property Reporting_MatriculaAlunoFCT_MenuSumarios As DTOAlunosFCT
    Public Property Reporting_MatriculaAlunoPAP_MenuSumarios As DTOAlunosPAP
    Public Property Reporting_ListaMatriculaAlunoPAP_MenuSumarios As List(Of DTOAlunosPAP)

    Public Property Reporting_ListaMatriculas_MenuMatriculas As List(Of DTOAlunoTurma_InovarAlunos)

    Public Property Reporting_MomentoAvaliacaoIntercalar As DTOMomentoAvalIntercalar = Nothing
    Public Property Reporting_PK_MomentoAvaliacaoIntercalar As String = ""

    Public Property Reporting_FKMatrizCurricular_MenuEA As Integer
    Public Property Reporting_FK_Modulo_EpocaRecuperacao As Integer
    Public Property Reporting_FK_Disciplina_EpocaRecuperacao As List(Of Integer)

    ''' <summary>
    ''' Slot pairs share a suffix: Cursos_AnoLectivoN is the key and Cursos_IDTurmaN is the value
    ''' that GetIdTurmaPeloAnoLetivo returns for it.
    ''' </summary>
    Public Property Cursos_IDTurma1 As Integer
    Public Property Cursos_IDTurma2 As Integer
    Public Property Cursos_IDTurma3 As Integer
    Public Property Cursos_AnoLectivo1 As String
    Public Property Cursos_AnoLectivo2 As String
    Public Property Cursos_AnoLectivo3 As String

    ''' <summary>
    ''' Compares the text with slots 1, 2 and 3 in that order, and the first equal slot wins. If
    ''' slots 2 and 3 hold the same year, slot 2's ID is returned. With no match the result is 0, so
    ''' callers must treat 0 as not found.
    ''' </summary>
    Public Function GetIdTurmaPeloAnoLetivo(ByVal AnoLectivoTexto As String) As Integer
        If Cursos_AnoLectivo1 = AnoLectivoTexto Then
            Return Cursos_IDTurma1
        ElseIf Cursos_AnoLectivo2 = AnoLectivoTexto Then
            Return Cursos_IDTurma2
        ElseIf Cursos_AnoLectivo3 = AnoLectivoTexto Then
            Return Cursos_IDTurma3
        Else
            Return 0
        End If
    End Function

    Public Property FKTurma_ParaPautasP014 As Integer

    Public Property FK_Modulo_Instrumentos As Integer


    ''' <summary>
    ''' Stores the number only; the public property below exposes it as text in both directions.
    ''' </summary>
    Private Property _NomeAnoDoProfissional As Integer
    Public Property NomeAnoDoProfissional As String
        Get
            ' Recomputes the description on every read from the stored number and the current
            ' AnoCurricular123 setting, so a read does not echo the string that was set.
            Return UtilsProfissional.GetDescricaoAnoCurricular(_NomeAnoDoProfissional, ApplicationHelper.GetFromApplication.Config_profissional.AnoCurricular123)
        End Get
        Set(value As String)
            ' CInt raises an InvalidCastException for text that is not numeric. For example, "3"
            ' stores 3.
            _NomeAnoDoProfissional = CInt(value)
        End Set
    End Property

End Class
