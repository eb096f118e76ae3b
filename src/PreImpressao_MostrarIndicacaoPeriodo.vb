' Lets the user choose one period, from 1 to 3, to show on a printout and passes that choice to
' the print options. On load it puts the period label into the captions, tags each box with its
' number, ticks the box for the session's current period and only then attaches the change
' handler. The handler and CheckOnlyOne keep at most one box ticked, and Print reads whichever box
' is ticked.
Imports InovarMais.Core.Pedagogico.Legacy.BLL
Imports InovarMais.Core.print
Imports InovarMais.Core.TO
Imports InovarMais.Core.DTO
Imports InovarMais.Core.Extensions
Imports EnsinoBasico.Resources

Public Class PreImpressao_MostrarIndicacaoPeriodo
    Implements ImPrePrintable

    Private Sub PreImpressao_MostrarIndicacaoPeriodo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.DesignMode Then
            gb.Text = gb.Text.FormatWith(Lang.Periodo.ToLower)
            chk1P.Text = chk1P.Text.FormatWith(Lang.Periodo)
            chk2P.Text = chk2P.Text.FormatWith(Lang.Periodo)
            chk3P.Text = chk3P.Text.FormatWith(Lang.Periodo)

            ' chk_CheckedChanged reads these tags back as the period number each box stands for.
            chk1P.Tag = 1
            chk2P.Tag = 2
            chk3P.Tag = 3

            ' This runs before AddEvents, so setting the first tick does not trigger the handler.
            Me.CheckOnlyOne(SessionHelper.GetFromSession.AnoLectivo.Periodo)

            AddEvents()
        End If
    End Sub

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Select Case True takes the first ticked box. If the user unticks the only ticked box,
        ' none is ticked and the value is 0.
        Select Case True
            Case chk1P.Checked
                opcoes.IndicacaoDoPeriodo = 1
            Case chk2P.Checked
                opcoes.IndicacaoDoPeriodo = 2
            Case chk3P.Checked
                opcoes.IndicacaoDoPeriodo = 3
            Case Else
                opcoes.IndicacaoDoPeriodo = 0
        End Select
    End Sub


    Private Sub chk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim chk As Gizmox.WebGUI.Forms.CheckBox = DirectCast(sender, Gizmox.WebGUI.Forms.CheckBox)

        If chk.Checked Then
            ' The handlers are detached because CheckOnlyOne changes Checked on the boxes, which
            ' would otherwise call this method again.
            RemoveEvents()
            ' This limits the choice to the session's current period: with period 2, ticking chk3P
            ' (tag 3) gives 2, so chk2P ends up ticked instead.
            Dim MaxNumber = Math.Min(SessionHelper.GetFromSession.AnoLectivo.Periodo, Utils.CInteger(chk.Tag))

            CheckOnlyOne(MaxNumber)

            AddEvents()
        End If
    End Sub

    Private Sub AddEvents()
        AddHandler Me.chk1P.CheckedChanged, AddressOf chk_CheckedChanged
        AddHandler Me.chk2P.CheckedChanged, AddressOf chk_CheckedChanged
        AddHandler Me.chk3P.CheckedChanged, AddressOf chk_CheckedChanged
    End Sub

    Private Sub RemoveEvents()
        RemoveHandler Me.chk1P.CheckedChanged, AddressOf chk_CheckedChanged
        RemoveHandler Me.chk2P.CheckedChanged, AddressOf chk_CheckedChanged
        RemoveHandler Me.chk3P.CheckedChanged, AddressOf chk_CheckedChanged
    End Sub

    Private Sub CheckOnlyOne(ByVal periodo As Integer)
        Dim chks() As Gizmox.WebGUI.Forms.CheckBox = New Gizmox.WebGUI.Forms.CheckBox() {chk1P, chk2P, chk3P}

        chks.ForEach(Sub(x) x.Checked = False)

        ' periodo must be from 1 to 3, because it indexes the three-box array.
        chks(periodo - 1).Checked = True
    End Sub

End Class
