' Turns a school year's bus enrolments into the flat table behind the EB148 transport map.
' Enrolments and used buses are loaded lazily by init, which both GetAutocarros and
' GetTableToPrint call first, so the same instance serves the dialog and the table.
' GetTableToPrint groups rows by chosen bus and then by stop code. For each weekday it fills a
' morning and an afternoon cell, using IsToAdd to blank days with no bus or stop and
' GetHorarioTarde to pick the afternoon time.
Imports InovarServices.Transportes

Public Class ImpressaoTransportsVM

    Private sTransporte As New MatriculaTransporteService

    Private ListaMatriculasAutoCarro As List(Of MatriculaTransporteService.MatriculaTransporteToPrint)
    Private ListaAutocarros As List(Of AutocarroEscolar)

    Private _anoLetivo As Integer

    Public Sub New(anoLetivo As Integer)
        Me._anoLetivo = anoLetivo
    End Sub

    Private Sub init()
        ' Only the enrolment list is checked, so both lists are fetched together on the first call
        ' and are never refreshed for the life of the instance.
        If Me.ListaMatriculasAutoCarro Is Nothing Then
            ListaMatriculasAutoCarro = sTransporte.DaMatriculaTransportes(_anoLetivo)
            ListaAutocarros = sTransporte.DaAutocarrosUsados(_anoLetivo)
        End If
    End Sub

    ''' <summary>
    ''' Cria a DT com os resultados a imprimir
    ''' </summary>
    ''' <param name="codigosAutocarro">Lista de codigos de auto carros escolhidos</param>
    Public Function GetTableToPrint(codigosAutocarro As List(Of String)) As DataTable

        init()

        Dim dt As New DataTable()

        ' Column order must match the array built for each row below. The names must match the
        ' renames in EB148's Excel export. Disc11 holds the bus, Disc12 the stop and Disc17 the
        ' class.
        dt.Columns.Add("Disc11", GetType(String))
        dt.Columns.Add("Disc12", GetType(String))
        dt.Columns.Add("Num_Proc", GetType(String))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("Disc17", GetType(String))

        dt.Columns.Add("Disc1", GetType(String))
        dt.Columns.Add("Disc2", GetType(String))
        dt.Columns.Add("Disc3", GetType(String))
        dt.Columns.Add("Disc4", GetType(String))
        dt.Columns.Add("Disc5", GetType(String))
        dt.Columns.Add("Disc6", GetType(String))
        dt.Columns.Add("Disc7", GetType(String))
        dt.Columns.Add("Disc8", GetType(String))
        dt.Columns.Add("Disc9", GetType(String))
        dt.Columns.Add("Disc10", GetType(String))

        Dim data = Me.ListaMatriculasAutoCarro

        dt.AcceptChanges()

        ' Rows are grouped by bus in the order given, then by stop code in ascending order. A
        ' student whose enrolment matches one bus and several stops appears once under each of
        ' those stops.
        For Each codigoAuto In codigosAutocarro
            For Each ss In GetParagensUsadas.OrderBy(Function(x) x.Key)
                ' ContainsAutoCarro and ContainsParagem test the enrolment as a whole. Each day's
                ' cells are then decided by IsToAdd, which looks for any bus and stop on that day,
                ' not this particular bus.
                For Each dados In data.Where(Function(x) x.ContainsAutoCarro(codigoAuto) And x.ContainsParagem(ss.Key) And Not x.AllStopsEmpty())

                    Dim l As New List(Of String)
                    l.Add(codigoAuto & " - " & dados.GetNameByCode(codigoAuto))
                    l.Add(ss.Key & " - " & ss.Value)
                    l.Add(dados.Processo)
                    l.Add(dados.NomeAluno)
                    l.Add(dados.TurmaToShow)

                    ' Day numbers follow the Portuguese weekday numbering, where 2 is Monday, and
                    ' give ten cells after the five text columns. For example, a student with a
                    ' bus and stop only on Wednesday gets times in the two day-4 cells and "--" in
                    ' the other eight.
                    For day = 2 To 6 'segunda a sexta
                        ' The morning cell shows the same HorarioManha on every day that passes
                        ' IsToAdd.
                        l.Add((If(Me.IsToAdd(day, dados), dados.HorarioManha, "--")))
                        l.Add((If(Me.IsToAdd(day, dados), GetHorarioTarde(day, dados), "--")))
                    Next
                    dt.Rows.Add(l.ToArray)

                Next
            Next
        Next

        Return dt
    End Function

    ''' <summary>
    ''' Retorna Lista de autocarros u=disponiveis
    ''' </summary>
    Public Function GetAutocarros() As IEnumerable(Of AutocarroEscolar)
        init()
        Return ListaAutocarros
    End Function

    Private Function GetHorarioTarde(dia As Integer, m As MatriculaTransporteService.MatriculaTransporteToPrint) As String
        Dim ret As String

        ' Tuesday and Wednesday (3 and 4) take HorarioTarde_2. Every other day, including values
        ' outside 2 to 6, takes HorarioTarde_1.
        Select Case dia
            Case 2
                ret = m.HorarioTarde_1
            Case 3
                ret = m.HorarioTarde_2
            Case 4
                ret = m.HorarioTarde_2
            Case 5
                ret = m.HorarioTarde_1
            Case 6
                ret = m.HorarioTarde_1
            Case Else
                ret = m.HorarioTarde_1
        End Select

        Return ret

    End Function

    ''' <summary>
    ''' Returns True when the enrolment has a bus code for that weekday. In VB a Nothing string
    ''' compares equal to "", so either one counts as no bus, and a day outside 2 to 6 falls back to
    ''' Monday's code.
    ''' </summary>
    Private Function TemAutoCarroDia(dia As Integer, m As MatriculaTransporteService.MatriculaTransporteToPrint) As Boolean
        Dim ret = m.CodigoAutocarroEscolarSegunda

        Select Case dia
            Case 2
                ret = m.CodigoAutocarroEscolarSegunda
            Case 3
                ret = m.CodigoAutocarroEscolarTerca
            Case 4
                ret = m.CodigoAutocarroEscolarQuarta
            Case 5
                ret = m.CodigoAutocarroEscolarQuinta
            Case 6
                ret = m.CodigoAutocarroEscolarSexta
        End Select

        If ret = "" OrElse ret Is Nothing Then
            Return False
        Else
            Return True

        End If

    End Function

    ''' <summary>
    ''' Applies the same test to the stop code. Each weekday from 2 to 6 returns from inside the
    ''' Select.
    ''' </summary>
    Private Function TemParagemDia(dia As Integer, m As MatriculaTransporteService.MatriculaTransporteToPrint) As Boolean
        Dim ret = m.CodigoParagemAutocarroSegunda

        Select Case dia
            Case 2
                Return m.CodigoParagemAutocarroSegunda <> ""
            Case 3
                Return m.CodigoParagemAutocarroTerca <> ""
            Case 4
                Return m.CodigoParagemAutocarroQuarta <> ""
            Case 5
                Return m.CodigoParagemAutocarroQuinta <> ""
            Case 6
                Return m.CodigoParagemAutocarroSexta <> ""
        End Select
        If ret = "" OrElse ret Is Nothing Then
            Return False
        Else
            Return True

        End If

    End Function

    ''' <summary>
    ''' A day's cells get times only when that day has both a bus code and a stop code.
    ''' </summary>
    Private Function IsToAdd(dia As Integer, m As MatriculaTransporteService.MatriculaTransporteToPrint)
        Return TemAutoCarroDia(dia, m) AndAlso TemParagemDia(dia, m)
    End Function

    ''' <summary>
    ''' Collects every stop code used on any weekday by any enrolment, each mapped to its name. A
    ''' code seen more than once keeps the last name written, and the empty code from days without a
    ''' stop is removed so it never becomes a group.
    ''' </summary>
    Private Function GetParagensUsadas() As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each m In Me.ListaMatriculasAutoCarro
            d(m.CodigoParagemAutocarroSegunda) = m.ParagemAutocarroSegunda
            d(m.CodigoParagemAutocarroTerca) = m.ParagemAutocarroTerca
            d(m.CodigoParagemAutocarroQuarta) = m.ParagemAutocarroQuarta
            d(m.CodigoParagemAutocarroQuinta) = m.ParagemAutocarroQuinta
            d(m.CodigoParagemAutocarroSexta) = m.ParagemAutocarroSexta
        Next
        If (d.ContainsKey("")) Then
            d.Remove("")
        End If
        Return d
    End Function
End Class
