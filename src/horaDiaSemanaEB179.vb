''' <summary>
''' Stores one time string per weekday and persists it through NewModelPersistence, keyed by school
''' year. Save reads the stored object, overwrites the hour of the given day and writes the object
''' back; GetDia and GetOBJ read it back. Day names are matched against lowercase Portuguese names
''' after ToLower, in the constructor, Add and DevolveHora alike.
''' </summary>
Public Class horaDiaSemanaEB179

    Public Property HoraSegunda As String
    Public Property HoraTerca As String
    Public Property HoraQuarta As String
    Public Property HoraQuinta As String
    Public Property HoraSexta As String
    Public Property HoraSabado As String
    Public Property HoraDomingo As String

    ''' <summary>
    ''' The class has no ToString override, so the instance contributes no property values to the
    ''' key. Every instance therefore maps to the same entry for a given anoletivo.
    ''' </summary>
    Private Shared Function BuildKey(d As horaDiaSemanaEB179, anoletivo As Integer) As String
        Return "{0}#{1}".FormatWith(d, anoletivo)
    End Function

    ''' <summary>
    ''' When an entry already exists, only the given day changes and the other days keep their
    ''' stored hours. When none exists, d is saved exactly as passed, with dia and hora not applied,
    ''' so the caller must already have set the day, for example through the two-argument
    ''' constructor.
    ''' </summary>
    Public Shared Sub Save(ByVal d As horaDiaSemanaEB179, anoletivo As Integer, ByVal dia As String, ByVal hora As String)
        '1ºlê o que têm
        Dim d2 As horaDiaSemanaEB179 = GetOBJ(New horaDiaSemanaEB179, anoletivo)
        If IsNothing(d2) = False Then
            '2ºveja se já existe um dia que é identico e substitia a hora
            d2.Add(d2, dia, hora)
            '3ºadiciona a class que tem as horas
            d = d2
        End If

        ' Saves either the updated stored object or the caller's d under the year's key, replacing
        ' what was there.
        InovarServices.NewModelPersistence.SerializeModel(d, BuildKey(d, anoletivo))
    End Sub

    ''' <summary>
    ''' Returns Nothing when nothing is stored for the year or when dia is not a recognised day
    ''' name.
    ''' </summary>
    Public Shared Function GetDia(ByVal d As horaDiaSemanaEB179, anoletivo As Integer, ByVal dia As String) As String
        Dim readedOBJ = InovarServices.NewModelPersistence.DeSerializeModel(Of horaDiaSemanaEB179)(BuildKey(d, anoletivo))
        If (readedOBJ IsNot Nothing) Then
            Return DevolveHora(dia, readedOBJ)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the stored object for the year, or Nothing when none has been saved.
    ''' </summary>
    Public Shared Function GetOBJ(ByVal d As horaDiaSemanaEB179, anoletivo As Integer) As horaDiaSemanaEB179
        Dim readedOBJ = InovarServices.NewModelPersistence.DeSerializeModel(Of horaDiaSemanaEB179)(BuildKey(d, anoletivo))

        If (readedOBJ IsNot Nothing) Then
            Return readedOBJ
        Else
            Return Nothing
        End If
    End Function

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets only the property of the matching day; an unrecognised name leaves all seven hours
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal diaNomeSemanaPortugues As String, ByVal hora As String)
        If SegundaFeira(diaNomeSemanaPortugues) Then
            Me.HoraSegunda = hora
        End If

        If TercaFeira(diaNomeSemanaPortugues) Then
            Me.HoraTerca = hora
        End If

        If QuartaFeira(diaNomeSemanaPortugues) Then
            Me.HoraQuarta = hora
        End If

        If QuintaFeira(diaNomeSemanaPortugues) Then
            Me.HoraQuinta = hora
        End If

        If SextaFeira(diaNomeSemanaPortugues) Then
            Me.HoraSexta = hora
        End If

        If Sabado(diaNomeSemanaPortugues) Then
            Me.HoraSabado = hora
        End If

        If Domingo(diaNomeSemanaPortugues) Then
            Me.HoraDomingo = hora
        End If

    End Sub

    ''' <summary>
    ''' Writes into obj, not into this instance; Save passes the same object as both target and
    ''' caller.
    ''' </summary>
    Public Sub Add(obj As horaDiaSemanaEB179, ByVal diaNomeSemanaPortugues As String, ByVal hora As String)
        If SegundaFeira(diaNomeSemanaPortugues) Then
            obj.HoraSegunda = hora
        End If

        If TercaFeira(diaNomeSemanaPortugues) Then
            obj.HoraTerca = hora
        End If

        If QuartaFeira(diaNomeSemanaPortugues) Then
            obj.HoraQuarta = hora
        End If

        If QuintaFeira(diaNomeSemanaPortugues) Then
            obj.HoraQuinta = hora
        End If

        If SextaFeira(diaNomeSemanaPortugues) Then
            obj.HoraSexta = hora
        End If

        If Sabado(diaNomeSemanaPortugues) Then
            obj.HoraSabado = hora
        End If

        If Domingo(diaNomeSemanaPortugues) Then
            obj.HoraDomingo = hora
        End If
    End Sub

    ''' <summary>
    ''' The day names are distinct, so at most one branch can match. "Sábado" returns HoraSabado,
    ''' and "sabado" without the accent returns Nothing.
    ''' </summary>
    Private Shared Function DevolveHora(ByVal diaNomeSemanaPortugues As String, obj As horaDiaSemanaEB179) As String
        If SegundaFeira(diaNomeSemanaPortugues) Then
            Return obj.HoraSegunda
        ElseIf TercaFeira(diaNomeSemanaPortugues) Then
            Return obj.HoraTerca
        ElseIf QuartaFeira(diaNomeSemanaPortugues) Then
            Return obj.HoraQuarta
        ElseIf QuintaFeira(diaNomeSemanaPortugues) Then
            Return obj.HoraQuinta
        ElseIf SextaFeira(diaNomeSemanaPortugues) Then
            Return obj.HoraSexta
        ElseIf Sabado(diaNomeSemanaPortugues) Then
            Return obj.HoraSabado
        ElseIf Domingo(diaNomeSemanaPortugues) Then
            Return obj.HoraDomingo
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The input is lowered before comparison, so "Segunda-Feira" matches; a Nothing day name
    ''' throws on ToLower.
    ''' </summary>
    Private Shared Function SegundaFeira(ByVal diaNomeSemanaPortugues As String) As Boolean
        Return diaNomeSemanaPortugues.ToLower = "segunda-feira"
    End Function

    Private Shared Function TercaFeira(ByVal diaNomeSemanaPortugues As String) As Boolean
        Return diaNomeSemanaPortugues.ToLower = "terça-feira"
    End Function

    Private Shared Function QuartaFeira(ByVal diaNomeSemanaPortugues As String) As Boolean
        Return diaNomeSemanaPortugues.ToLower = "quarta-feira"
    End Function

    Private Shared Function QuintaFeira(ByVal diaNomeSemanaPortugues As String) As Boolean
        Return diaNomeSemanaPortugues.ToLower = "quinta-feira"
    End Function

    Private Shared Function SextaFeira(ByVal diaNomeSemanaPortugues As String) As Boolean
        Return diaNomeSemanaPortugues.ToLower = "sexta-feira"
    End Function

    Private Shared Function Sabado(ByVal diaNomeSemanaPortugues As String) As Boolean
        Return diaNomeSemanaPortugues.ToLower = "sábado"
    End Function

    Private Shared Function Domingo(ByVal diaNomeSemanaPortugues As String) As Boolean
        Return diaNomeSemanaPortugues.ToLower = "domingo"
    End Function

End Class
