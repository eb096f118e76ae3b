Namespace InovarMais.Reporting

    ''' <summary>
    ''' The progress of the reports printed one after another in a print job: the names of the
    ''' reports done, the pages (reports) done so far, and the start of each new report.
    ''' </summary>
    Public NotInheritable Class Pagination
        Private Sub New()
        End Sub

        Private Shared ReadOnly _reports As New List(Of String)

        ''' <summary>The reports added so far, in order.</summary>
        Public Shared ReadOnly Property Reports As List(Of String)
            Get
                SyncLock _reports
                    Return _reports.ToList()
                End SyncLock
            End Get
        End Property

        ''' <summary>How many pages (reports) were done.</summary>
        Public Shared Property TotalPagesDone As Integer

        ''' <summary>How many reports were started.</summary>
        Public Shared Property TotalReports As Integer

        ''' <summary>Records a report done, by its name.</summary>
        Public Shared Sub Add(nomeRelatorio As String)
            SyncLock _reports
                _reports.Add(nomeRelatorio)
            End SyncLock
        End Sub

        ''' <summary>Starts the count of a new report.</summary>
        Public Shared Sub NewReport()
            TotalReports += 1
        End Sub

    End Class

End Namespace
