' Holds the school year and term data for a session: the year as an integer, the active term, and
' start, end and intercalar dates for three terms. Texto formats the year according to the country
' from Culture. InicioPeriodo and FimPeriodo map terms 1 to 3 onto the matching date properties.
Imports InovarServices
Imports InovarServices.Angola
Imports InovarMais.Core.Extensions
Public Class SessionHelperAnoLectivo

    Public Property ID As Integer
    Public Property Inteiro As Integer
    Public ReadOnly Property Texto As String
        Get
            Select Case Culture.GetCountry()
                Case Culture.Country.AGO
                    ' Angola formatting is delegated entirely to AngolaHelper.
                    Return AngolaHelper.GetRealAnoLetivo(Inteiro)
                    Exit Select
                Case Culture.Country.PT
                    ' For Inteiro 2023 this gives "2023/24", because the following year "2024" is
                    ' cut after its first two characters.
                    Return "{0}/{1}".FormatWith(Inteiro, CStr(Inteiro + 1).Substring(2))
                    Exit Select
            End Select
            ' Countries other than AGO and PT get an empty string.
            Return ""
        End Get
    End Property
    Public Property Periodo As Integer
    Public Property PeriodoTexto As String = ""

    ''' <summary>
    ''' Unset dates default to 1900-01-01, which differs from the Date.MinValue returned for an
    ''' unknown term number.
    ''' </summary>
    Public Property Inicio1PGlobal As DateTime = New DateTime(1900,1,1)
    Public Property Fim1PGlobal As DateTime = New DateTime(1900, 1, 1)
    Public Property Fim1PIntercalarGlobal As DateTime = New DateTime(1900, 1, 1)

    Public Property Inicio2PGlobal As DateTime = New DateTime(1900, 1, 1)
    Public Property Fim2PGlobal As DateTime = New DateTime(1900, 1, 1)
    Public Property Fim2PIntercalarGlobal As DateTime = New DateTime(1900, 1, 1)

    Public Property Inicio3PGlobal As DateTime = New DateTime(1900, 1, 1)
    Public Property Fim3PGlobal As DateTime = New DateTime(1900, 1, 1)
    Public Property Fim3PIntercalarGlobal As DateTime = New DateTime(1900, 1, 1)

    ''' <summary>
    ''' Uses the stored Periodo, so a value outside 1 to 3 yields Date.MinValue.
    ''' </summary>
    Public Function InicioPeridoAtivo() As DateTime
        Return InicioPeriodo(Me.Periodo)
    End Function

    Public Function FimPeridoAtivo() As DateTime
        Return FimPeriodo(Me.Periodo)
    End Function

    Public Function InicioPeriodo(periodo As Integer) As DateTime
        Select Case periodo
            Case 1
                Return Inicio1PGlobal
                Exit Select
            Case 2
                Return Inicio2PGlobal
                Exit Select
            Case 3
                Return Inicio3PGlobal
                Exit Select
        End Select
        Return Date.MinValue
    End Function
    ''' <summary>
    ''' Only the Fim*PGlobal dates are returned here; the intercalar dates are never selected by
    ''' this method.
    ''' </summary>
    Public Function FimPeriodo(periodo As Integer) As DateTime
        Select Case periodo
            Case 1
                return Fim1PGlobal
                Exit Select
            Case 2
                return Fim2PGlobal
                Exit Select
            Case 3
                return Fim3PGlobal
                Exit Select
        End Select
        return Date.MinValue
    End Function

    Public Property DisponivelParaConsulta As Boolean
    Public Property BloqueiaNumTurma As Boolean
End Class
