' Lets the user pick a date and an hour for a printout, and remembers one hour per weekday.
' Changing the date looks up the hour saved for that weekday in the session's school year. Leaving
' the hour box validates the hour and saves it back. BadDataOn checks both values and Print copies
' them into the PrePrintDTO. The school year always comes from SessionHelper.GetFromSession.
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports System.Collections.Generic

Public Class PreImpressao_Data_Hora
    Inherits Gizmox.WebGUI.Forms.UserControl

    Implements ImPrePrintable

#Region "Propriedades"
    Public Property opcoes As PrePrintDTO

#End Region

#Region " Extraido de ImPrePrintable "

    ''' <summary>
    ''' An empty list means the date lies within the active year's range (Inicio1PGlobal to
    ''' Fim3PGlobal) and the hour text passes Utils.EHora.
    ''' </summary>
    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Dim badList As New List(Of String)

        Dim session = SessionHelper.GetFromSession()
        If IsBetween(dtpData.Value, session.AnoLectivo.Inicio1PGlobal, session.AnoLectivo.Fim3PGlobal) = False Then
            badList.Add("A data não pode estar fora do alcance do ano letivo ativo.")
        End If

        Dim response As String = ValidacaoHora()
        If IsNothing(response) = False Then badList.Add(response)

        Return badList
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.Data = Me.dtpData.Value
        opcoes.Hora = MTb_Hora.Text
    End Sub

    Private Sub PreImpressao_Data_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Starting on today means a changed value raises ValueChanged, which fills the hour for
        ' today's weekday.
        Me.dtpData.Value = Now
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub

#End Region

#Region "Métodos"

    Private Sub VerificaValorAtribuidoAdia()
        Dim session = SessionHelper.GetFromSession()

        ' Looks up the hour stored for the picked date's Portuguese weekday in the current school
        ' year. A Nothing result falls back to the current time, e.g. 14:05.
        Dim hora = horaDiaSemanaEB179.GetDia(New horaDiaSemanaEB179, session.AnoLectivo.Inteiro, dtpData.Value.WeekDayPortuguese)
        If IsNothing(hora) = False Then
            MTb_Hora.Text = hora
        Else
            MTb_Hora.Text = Now.ToString("HH:mm")
        End If
    End Sub

#End Region

#Region "Events"
    Private Sub MTb_Hora_Leave(sender as object, e as EventArgs) handles MTb_Hora.Leave

        Dim session = SessionHelper.GetFromSession()

        ' Validation comes first so that an invalid hour only shows a warning and is never saved
        ' for the weekday.
        dim response as string = ValidacaoHora()
        if IsNothing(response) = false  Then
            MyMsg.W(response)
            return
        End If

        horaDiaSemanaEB179.Save(New HoraDiaSemanaEB179(dtpdata.Value.WeekDayPortuguese, me.MTb_Hora.Text), session.AnoLectivo.Inteiro, dtpData.Value.WeekDayPortuguese, me.MTb_Hora.Text)
        
    End Sub

    Private Sub dtpData_ValueChanged(sender As Object, e As EventArgs) Handles dtpData.ValueChanged
        VerificaValorAtribuidoAdia()
    End Sub

    ''' <summary>
    ''' Returns Nothing when the hour text is valid and a message otherwise. Both callers test the
    ''' result with IsNothing.
    ''' </summary>
    Private Function ValidacaoHora() As String
        if  Not  Utils.EHora(me.MTb_Hora.Text) then
            return "Formato de hora inválido."
        end if

        return Nothing
    End Function
#End Region

End Class
