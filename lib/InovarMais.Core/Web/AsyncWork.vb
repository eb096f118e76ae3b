Imports System.Globalization

Namespace InovarMais.Core.Web

    ''' <summary>
    ''' The long task of one window or panel: the work runs through an ASyncTask and, once it has
    ''' said it is finished (SetFinished), the follow-up runs back on the UI thread. Work that ends
    ''' without saying so gets no follow-up; a failure of the work is shown instead of it.
    ''' </summary>
    Friend Class AsyncWork

        Private _Finished As Boolean

        Public Sub Start(ByVal work As Action, ByVal followUp As Action, ByVal timeOutSeconds As Integer, ByVal warning As String, ByVal uiCulture As CultureInfo)
            _Finished = False
            Dim task As New ASyncTask(timeOutSeconds, warning, uiCulture)
            task.Run(work, Sub()
                               If _Finished AndAlso followUp IsNot Nothing Then followUp()
                           End Sub)
        End Sub

        Public Sub SetFinished()
            _Finished = True
        End Sub

    End Class

End Namespace
