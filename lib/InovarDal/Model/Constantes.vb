' Names of the session entries that the reporting pages share.

Namespace InovarDal.Common

    ''' <summary>
    ''' Holds only Const strings and cannot be created or inherited, so the keys are reached as
    ''' Constantes.Name; VB compiles a Const's value into each place that uses it, so changing a
    ''' value takes effect only where callers are rebuilt.
    ''' </summary>
    Public NotInheritable Class Constantes

        ''' <summary>
        ''' The private constructor stops instances from being made, since the class has nothing but
        ''' constants.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Each value is spelled the same as its constant's name, so every key here is distinct;
        ''' two constants with the same value would make two pages read and write one session entry.
        ''' </summary>
        Public Const CurrentSessionInovarAlunosDisciplinasPrograma As String = "CurrentSessionInovarAlunosDisciplinasPrograma"
        Public Const CurrentSessionInovarAlunosFKsAlunos As String = "CurrentSessionInovarAlunosFKsAlunos"
        Public Const CurrentSessionInovarAlunosReportingActasFromComunicacoesEmail As String = "CurrentSessionInovarAlunosReportingActasFromComunicacoesEmail"
        Public Const CurrentSessionInovarAlunosReportingPKReuniaoEncarregadoEducacao As String = "CurrentSessionInovarAlunosReportingPKReuniaoEncarregadoEducacao"
        ''' <summary>
        ''' From here the names use underscores. The value is still the exact text, and a page that
        ''' writes an entry under one key finds it again only through that same text.
        ''' </summary>
        Public Const Current_Session_Reporting_AlunosSeleccionadoRelatoriosApoio As String = "Current_Session_Reporting_AlunosSeleccionadoRelatoriosApoio"
        Public Const Current_Session_Reporting_AtaDepartamentoCanUseWord As String = "Current_Session_Reporting_AtaDepartamentoCanUseWord"
        Public Const Current_Session_Reporting_AtaOutrasCanUseWord As String = "Current_Session_Reporting_AtaOutrasCanUseWord"
        Public Const Current_Session_Reporting_DataTable_Estatistica_AlunoEX As String = "Current_Session_Reporting_DataTable_Estatistica_AlunoEX"
        Public Const Current_Session_Reporting_DataTable_Estatistica_Excelencia As String = "Current_Session_Reporting_DataTable_Estatistica_Excelencia"
        Public Const Current_Session_Reporting_DataTable_Estatistica_GlobalEX As String = "Current_Session_Reporting_DataTable_Estatistica_GlobalEX"
        Public Const Current_Session_Reporting_DtoDisciplina_MenuTurmasCurriculos As String = "Current_Session_Reporting_DtoDisciplina_MenuTurmasCurriculos"
        ''' <summary>
        ''' The name ends in "Work" and its value matches it. Anything that looks this entry up must
        ''' use this exact text.
        ''' </summary>
        Public Const Current_Session_Reporting_EquipaPedagogicaActaCanUseWork As String = "Current_Session_Reporting_EquipaPedagogicaActaCanUseWork"
        Public Const Current_Session_Reporting_IDAtaDepartamento As String = "Current_Session_Reporting_IDAtaDepartamento"
        Public Const Current_Session_Reporting_IDAtaOutras As String = "Current_Session_Reporting_IDAtaOutras"
        Public Const Current_Session_Reporting_ListaRelatoriosApoio As String = "Current_Session_Reporting_ListaRelatoriosApoio"
        Public Const Current_Session_Reporting_PK_EquipaPedagogicaActa As String = "Current_Session_Reporting_PK_EquipaPedagogicaActa"
        Public Const Current_Session_Reporting_PK_MomentoReuniao As String = "Current_Session_Reporting_PK_MomentoReuniao"

    End Class

End Namespace
