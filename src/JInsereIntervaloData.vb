' Dialog for choosing a start and end date, each picked on a calendar whose value is mirrored into
' a text box as zero-padded dd-mm-yyyy. PopulateForm must be called first to set the result
' callback, the initial dates and an optional class id. The select button checks both text boxes,
' closes the form and passes the two dates to the callback. The whole-year button fills both dates
' from the class's stored evaluation configuration.
Imports InovarServices.GLOBAL_
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions

Public Class JInsereIntervaloData
	Inherits InovarMais.Core.Web.FormBase
	Dim sUtil As New UtilService

	Public Sub PopulateForm(slctAction As Action(Of Date, Date), inicio As Date, fim As Date, Optional idTurma As Int32 = 0)
		Me.dataSelected = slctAction
		Me.myIdTurma = idTurma

		' With no class id, the whole-year button is hidden, since it needs an id to load a
		' configuration.
		If idTurma = 0 Then
			Me.Height -= 26
			Me.btAllYear.Visible = False
		End If

		Me.calendar1.Value = inicio
		Me.txtData1.Text = Me.calendar1.Value.To_ddmmyyyy_ZeroPadded
		Me.calendar2.Value = fim
		Me.txtData2.Text = Me.calendar2.Value.To_ddmmyyyy_ZeroPadded
	End Sub

	Private Sub calendar1_ValueChanged(sender As Object, e As EventArgs) Handles calendar1.ValueChanged
		Me.txtData1.Text = Me.calendar1.Value.To_ddmmyyyy_ZeroPadded
	End Sub

	Private Sub calendar2_ValueChanged(sender As Object, e As EventArgs) Handles calendar2.ValueChanged
		Me.txtData2.Text = Me.calendar2.Value.To_ddmmyyyy_ZeroPadded
	End Sub

	Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btSelect.Click
		Dim d1 = sUtil.EData(Me.txtData1.Text)
		Dim d2 = sUtil.EData(Me.txtData2.Text)
		' On invalid input the warning is shown and the dialog stays open with the callback not
		' called.
		If Not d1 OrElse Not d2 Then
			MyMsg.W("Data inválida!" & vbCrLf & "Formato da data: dd-mm-aaaa.")
			Exit Sub
		End If
		Close()
		Dispose()
		' Dates come from the text boxes, so hand-typed text wins over the calendars; the callback
		' runs after Close and Dispose.
		dataSelected(CDate(Me.txtData1.Text), CDate(Me.txtData2.Text))
	End Sub

	Private Sub btnHoje1_Click(sender As Object, e As EventArgs) Handles btnHoje1.Click
		' Setting Value raises ValueChanged, which refreshes the matching text box.
		Me.calendar1.Value = DateAndTime.Today
	End Sub

	Private Sub btnHoje2_Click(sender As Object, e As EventArgs) Handles btnHoje2.Click
		Me.calendar2.Value = DateAndTime.Today
	End Sub

	Private dataSelected As Action(Of Date, Date)
	Private myIdTurma As Int32

	Private Sub btAllYear_Click(sender As Object, e As EventArgs) Handles btAllYear.Click
		If EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(SessionHelper.GetFromSession.AnoLectivo.Inteiro) Then
			Dim dadosAvaliacaoTurma = CType(New InovarServices.DadosExtraTurmaService, InovarServices.IDadosExtraTurmaService).Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres)(Me.myIdTurma)
			' The range runs from the earliest period start to the latest period end.
			Dim semestres = (From x In dadosAvaliacaoTurma.Periodos Select x.Inicio).ToList
			' Start dates in year 1900 are dropped so they cannot become the minimum; if every
			' start is dropped, the first calendar keeps its current value.
			semestres.RemoveAll(Function(x) x.Year = 1900)
			If semestres.Count > 0 Then Me.calendar1.Value = semestres.Min
			Me.txtData1.Text = Me.calendar1.Value.To_ddmmyyyy_ZeroPadded
			' End dates are not filtered, so every period's end counts toward the maximum.
			Me.calendar2.Value = (From x In dadosAvaliacaoTurma.Periodos Select x.Fim).Max
			Me.txtData2.Text = Me.calendar2.Value.To_ddmmyyyy_ZeroPadded
			Exit Sub
		End If

		Dim dados = CType(New InovarServices.DadosExtraTurmaService, InovarServices.IDadosExtraTurmaService).Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(Me.myIdTurma)
		' Without semesters the range runs from the first period's start to the third period's
		' end.
		Me.calendar1.Value = dados.Inicio1P
		Me.txtData1.Text = Me.calendar1.Value.To_ddmmyyyy_ZeroPadded
		Me.calendar2.Value = dados.Fim3P
		Me.txtData2.Text = Me.calendar2.Value.To_ddmmyyyy_ZeroPadded
	End Sub
End Class
