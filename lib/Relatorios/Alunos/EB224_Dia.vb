' Layout family Relatorios.Alunos.EB224: the types and members its callers touch.
Imports System.Runtime.CompilerServices

Namespace Relatorios.Alunos.EB224

    ''' <summary>A day and hour of a pupil's instrument lesson.</summary>
    Public Class Dia
        Public Property DayOfWeek As System.DayOfWeek
        Public Property Data As String
        Public Property Dia As String
        Public Property Hora As String
    End Class

    Public Module EB224Extensions

        ''' <summary>Gives the report its rows (the pupils' lessons).</summary>
        <Extension>
        Public Sub SetToReport(report As Telerik.Reporting.Report, dados As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(report, "dados", dados)
        End Sub

    End Module

End Namespace
