''' <summary>
''' Creates the report-button variant that fits the session's school year, so callers never pick
''' among versions themselves. Each public getter names the three classes of one report, and the
''' shared generic method makes the choice.
''' </summary>
Public Class AngolaReportsHelper

    ''' <summary>
    ''' The thresholds are checked from newest down: 2025 or later yields rpt2025, 2021 to 2024
    ''' yields rpt2021, and 2020 or earlier yields rpt.
    ''' </summary>
    Private Shared Function GetControl(Of rpt As {New, ButtonTelerik, IAmReportButton}, rpt2021 As {New, ButtonTelerik, IAmReportButton}, rpt2025 As {New, ButtonTelerik, IAmReportButton})() As IAmReportButton

        Dim AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Inteiro
        If AnoLetivo >= 2025 Then
            Return New rpt2025
        ElseIf AnoLetivo >= 2021 Then
            Return New rpt2021
        Else
            Return New rpt
        End If
    End Function

    Public Shared Function GetAO11() As IAmReportButton
        Return GetControl(Of AO_11, AO_11_2021, AO_11_2025)()
    End Function
    Public Shared Function GetAO26() As IAmReportButton
        Return GetControl(Of AO_26, AO_26_2021, AO_26_2025)()
    End Function

    Public Shared Function GetAO26A() As IAmReportButton
        Return GetControl(Of AO_26A, AO_26A_2021, AO_26A_2025)()
    End Function
    Public Shared Function GetAO27A() As IAmReportButton
        Return GetControl(Of AO_27a, AO_27a_2021, AO_27a_2025)()
    End Function
    Public Shared Function GetAO27B() As IAmReportButton
        Return GetControl(Of AO_27b, AO_27b_2021, AO_27b_2025)()
    End Function
    Public Shared Function GetAO28() As IAmReportButton
        Return GetControl(Of AO_28, AO_28_2021, AO_28_2025)()
    End Function
    Public Shared Function GetAO28F() As IAmReportButton
        Return GetControl(Of AO_28F, AO_28F_2021, AO_28F_2025)()
    End Function

End Class
