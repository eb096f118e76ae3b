Namespace InovarServices

    ''' <summary>Outcome of a validation that, when it passes, also gives the object it produced (ResultObject).</summary>
    Public Class ValidationResult(Of T)
        Inherits ValidationResult

        ''' <summary>
        ''' Set on both success and failure, whenever the factory methods are given an object.
        ''' </summary>
        Public Property ResultObject As T

        ''' <summary>
        ''' Leaves the base fields and ResultObject at their defaults.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(isValid As Boolean, message As String, resultObject As T)
            MyBase.New(isValid, message)
            Me.ResultObject = resultObject
        End Sub

        ''' <summary>
        ''' Success with an empty message.
        ''' </summary>
        Public Overloads Shared Function ValidResult(resultObject As T) As ValidationResult(Of T)
            Return New ValidationResult(Of T)(True, "", resultObject)
        End Function

        ''' <summary>
        ''' Failure that still carries the object, for example the partly built one.
        ''' </summary>
        Public Overloads Shared Function NotValidResult(message As String, resultObject As T) As ValidationResult(Of T)
            Return New ValidationResult(Of T)(False, message, resultObject)
        End Function

    End Class

End Namespace
