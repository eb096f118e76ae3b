' A dialog for choosing how a class report is printed. The user picks one of three mutually
' exclusive print types and, for the full record, a time limit, then sets several option
' checkboxes. PopulateForm must be called before the form is shown, to seed the date range and
' possibly hide one average option. On confirmation the form closes and passes every choice to the
' PodeImprimir callback, which the caller assigns; if it is left unset, the choices go nowhere.
Imports InovarMais.Core.Web
Imports InovarMais.Core
Imports Gizmox.WebGUI.Forms
Imports System.Drawing
Imports System.ComponentModel

Partial Public Class JEscolherDadosP013
    Inherits FormBase

#Region " Windows Form Designer generated code "

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Closes without invoking PodeImprimir, so the caller receives no selection.
    ''' </summary>
    Private Sub BtFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub


    Private Sub BtGravar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click

        Dim Tipo As Integer = 0


        ' Select Case True takes the first checked box in this order. The CheckedChanged handlers
        ' below clear the other two type boxes, so normally at most one is checked. Tipo stays 0
        ' when none is.
        Select Case True
            Case CkbApenasDisciplinas.Checked
                Tipo = 1
            Case CkbDisciplinasModulos.Checked
                Tipo = 2
            Case CkbRegistoCompleto.Checked
                Tipo = 3
        End Select

        If Tipo = 0 Then
            MyMsg.W("Não indicou o tipo de impressão.", "Impressões")
            Exit Sub
        End If

        ' Only type 3 requires a time limit and an ordered date range; types 1 and 2 skip both
        ' checks.
        If Tipo = 3 Then
            If Not CkbAnoLectivoCorrente.Checked And Not CkbTodosAnosLectivos.Checked And Not chkEntreDatas.Checked Then
                MyMsg.W("Não indicou o limite da impressão.", "Impressões")
                Exit Sub
            End If
            ' Equal start and end dates pass this check; only a start later than the end is
            ' rejected.
            If chkEntreDatas.Checked AndAlso DTPDataInicio.Value > DTPDataFim.Value Then
                MyMsg.W("O intervalo de datas não é válido.", "Impressões")
                Exit Sub
            End If

        End If

        ' The dialog is closed before the callback runs, so any printing starts after the form is
        ' gone.
        Me.Dispose()
        Me.Close()


        If PodeImprimir IsNot Nothing Then
            ' The argument order must match the PodeImprimir signature. "All years" is not passed
            ' explicitly: it is implied when both the current-year flag and the between-dates flag
            ' are False.
            PodeImprimir.Invoke(Tipo, CkbAnoLectivoCorrente.Checked, chkEntreDatas.Checked, DTPDataInicio.Value, DTPDataFim.Value, Me.chkAssinaturaDC.Checked, Me.chkImprimirPaginacao.Checked, Me.chkSemRubrica.Checked, Me.chkMediaCursoDecLei139.Checked, Me.chkLinhasAlternadas.Checked, Me.chkObsMatricula.Checked, Me.chkAssinaDT.Checked, Me.chkMediaEmPontos.Checked)


        End If

    End Sub

    ''' <summary>
    ''' Checking one limit box clears the other two. Unchecking clears nothing, so all three can end
    ''' up off, which BtGravar_Click rejects for type 3.
    ''' </summary>
    Private Sub CkbAnoLectivoCorrente_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkbAnoLectivoCorrente.CheckedChanged
        If CkbAnoLectivoCorrente.Checked Then
            CkbTodosAnosLectivos.Checked = False
            chkEntreDatas.Checked = False
        End If
    End Sub

    Private Sub CkbTodosAnosLectivos_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkbTodosAnosLectivos.CheckedChanged
        If CkbTodosAnosLectivos.Checked Then
            CkbAnoLectivoCorrente.Checked = False
            chkEntreDatas.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' GroupBox2 is shown only while the full record (type 3) is selected.
    ''' </summary>
    Private Sub CkbApenasDisciplinas_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkbApenasDisciplinas.CheckedChanged
        If CkbApenasDisciplinas.Checked Then
            CkbDisciplinasModulos.Checked = False
            CkbRegistoCompleto.Checked = False

            GroupBox2.Visible = False

        End If
    End Sub

    Private Sub CkbRegistoCompleto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkbRegistoCompleto.CheckedChanged
        If CkbRegistoCompleto.Checked Then
            CkbDisciplinasModulos.Checked = False
            CkbApenasDisciplinas.Checked = False
            GroupBox2.Visible = True

        End If
    End Sub

    Private Sub CkbDisciplinasModulos_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CkbDisciplinasModulos.CheckedChanged
        If CkbDisciplinasModulos.Checked Then
            CkbRegistoCompleto.Checked = False
            CkbApenasDisciplinas.Checked = False

            GroupBox2.Visible = False

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Assigned by the caller; receives Tipo, the limit flags, both dates, then eight option flags.
    ''' </summary>
    Public PodeImprimir As Action(Of Integer, Boolean, Boolean, Date, Date, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)


    ''' <summary>
    ''' The date panel PAEntreDatas is visible exactly while this box is checked.
    ''' </summary>
    Private Sub chkEntreDatas_CheckedChanged(sender As Object, e As EventArgs) Handles chkEntreDatas.CheckedChanged
        If chkEntreDatas.Checked Then
            CkbAnoLectivoCorrente.Checked = False
            CkbTodosAnosLectivos.Checked = False

            PAEntreDatas.Visible = True
        Else
            PAEntreDatas.Visible = False
        End If
    End Sub

    Public Sub PopulateForm(FKTurma As Integer)

        ' The start date defaults to "01-09-" followed by the session's school year, and the end
        ' date defaults to now.
        DTPDataInicio.Value = Utils.CDateMinha("01-09-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)
        DTPDataFim.Value = Date.Now
        Dim Portaria235Aplicar = New InovarProfissionalDAL.DAL.CursoServiceNew().GetAnoLetivoParaPortaria235("", False)

        Dim AnoCurso = New InovarProfissionalDAL.DAL.TurmaWebService().GetAnoInicialCursoDaOferta_PelaOfertaOuMatriculaIDTurma(0, 0, FKTurma)

        ' For courses whose first year is at or after the year from GetAnoLetivoParaPortaria235,
        ' the option is unchecked before it is hidden, so the callback receives False for it.
        If AnoCurso >= Portaria235Aplicar Then
            chkMediaCursoDecLei139.Checked = False
            chkMediaCursoDecLei139.Visible = False
        End If

    End Sub
End Class
