' Lets the user choose an output format and one of four mutually exclusive print templates for a
' student document, then passes those choices to a callback supplied by the caller. The caller
' sets PodeImprimir and calls PopulateForm, which shows or hides the options. The print button
' checks that a template is selected, builds a PrePrintDTO, closes the form and invokes the
' callback. The CheckedChanged handlers keep at most one template box checked.
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common.Resources
Imports InovarAlunos.Commons
Imports InovarProfissionalDAL.DAL
Imports InovarMais.Core.Shared

Public Class JEscolherDadosP032
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Arguments are the preferences, the decree-law average flag, a constant False, the new-model
    ''' flag and the PAFC flag, in that order; the callback is invoked only when it has been set.
    ''' </summary>
    Public PodeImprimir As Action(Of PrePrintDTO, Boolean, Boolean, Boolean, Boolean)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub PopulateForm(ByVal PKAluno As Integer, MostraExcel As Boolean, MostraWord As Boolean,
                          MostraModulos As Boolean, MostraModulosMasSemAsNotas As Boolean, MostraNovoModeloImpresso As Boolean,
                          mostraDigitosValidadeCC As Boolean, FKTurma As Integer, mostraNovoModeloPAFC As Boolean)
        rbtExcel.Visible = MostraExcel
        rbtDoc.Visible = MostraWord
        chkNovoModelo.Visible = MostraNovoModeloImpresso
        chkDigitosValidadeCC.Visible = mostraDigitosValidadeCC
        chkNovoModeloPAFC.Visible = mostraNovoModeloPAFC
        ' The form opens with the PAFC template selected and the 2022 template cleared, so IsValid
        ' passes without user action.
        chkNovoModeloPAFC.Checked = True
        chkModeloAPartir2022.Checked = False

        Dim anoLetivo As Integer = New CursoServiceNew().GetAnoLetivoParaPortaria235("", False)
        Dim anoCurso = New TurmaWebService().GetAnoInicialCursoDaOferta_PelaOfertaOuMatriculaIDTurma(0, 0, FKTurma)
        ' The decree-law average option is cleared and hidden when the course's starting year is
        ' at or after the year returned for Portaria 235, including when the two are equal.
        If anoCurso >= anoLetivo Then
            chkMediaCursoDecLei139.Checked = False
            chkMediaCursoDecLei139.Visible = False
        End If
    End Sub

    Private Sub BtImprimir_Click(ByVal sender As Object,
                            ByVal e As System.EventArgs) Handles BtImprimir.Click
        If Not Me.IsValid Then
            MyMsg.W("Não selecionou um modelo válido", "Impressões") : Exit Sub
        End If

        Dim Preferencias As PrePrintDTO = New PrePrintDTO

        ' If no radio button is checked, Extensao and Formato keep the defaults of a new
        ' PrePrintDTO.
        If rbtExcel.Checked Then
            Preferencias.Extensao = ".xls"
            Preferencias.Formato = DownloadContentType.Excel
        ElseIf rbtDoc.Checked Then
            Preferencias.Extensao = ".doc"
            Preferencias.Formato = DownloadContentType.Word
        ElseIf rbtPDF.Checked Then
            Preferencias.Extensao = ".pdf"
            Preferencias.Formato = DownloadContentType.PDF
        End If

        ' The form is disposed and closed before the remaining check boxes are read and the
        ' callback runs.
        MyBase.Dispose()
        MyBase.Close()

        ' Checking this one box removes both the CC digits and the ID document expiry date from
        ' the output.
        Preferencias.ComDigitosCC = Not chkDigitosValidadeCC.Checked
        Preferencias.ComDataValidadeDocIdent = Not chkDigitosValidadeCC.Checked

        Preferencias.ModeloWordAPartir2022 = chkModeloAPartir2022.Checked

        If PodeImprimir IsNot Nothing Then
            PodeImprimir(Preferencias, chkMediaCursoDecLei139.Checked, False, chkNovoModelo.Checked, chkNovoModeloPAFC.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Only the template boxes are checked here; a missing format does not make the form invalid.
    ''' </summary>
    Private Function IsValid() As Boolean
        Return chkAnterior2016.Checked OrElse chkNovoModelo.Checked OrElse chkNovoModeloPAFC.Checked OrElse chkModeloAPartir2022.Checked
    End Function

    ''' <summary>
    ''' Checking any template box clears the other three, but unchecking one leaves the rest alone,
    ''' so an empty selection is possible and IsValid rejects it.
    ''' </summary>
    Private Sub chkNovoModeloPAFC_CheckedChanged(sender As Object, e As EventArgs) Handles chkNovoModeloPAFC.CheckedChanged
        If chkNovoModeloPAFC.Checked Then
            chkNovoModelo.Checked = False
            chkAnterior2016.Checked = False
            chkModeloAPartir2022.Checked = False
        End If
    End Sub

    Private Sub chkNovoModelo_CheckedChanged(sender As Object, e As EventArgs) Handles chkNovoModelo.CheckedChanged
        If chkNovoModelo.Checked Then
            chkNovoModeloPAFC.Checked = False
            chkAnterior2016.Checked = False
            chkModeloAPartir2022.Checked = False
        End If
    End Sub

    Private Sub chkAnterior2016_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnterior2016.CheckedChanged
        If chkAnterior2016.Checked Then
            chkNovoModeloPAFC.Checked = False
            chkNovoModelo.Checked = False
            chkModeloAPartir2022.Checked = False
        End If
    End Sub

    Private Sub chkModeloAPartir2022_CheckedChanged(sender As Object, e As EventArgs) Handles chkModeloAPartir2022.CheckedChanged
        ' Checking the 2022 template switches the format to Word and disables Excel; unchecking it
        ' switches to PDF and re-enables Excel.
        rbtDoc.Checked = chkModeloAPartir2022.Checked
        rbtPDF.Checked = Not chkModeloAPartir2022.Checked
        rbtExcel.Enabled = Not chkModeloAPartir2022.Checked
        If chkModeloAPartir2022.Checked Then
            chkNovoModeloPAFC.Checked = False
            chkNovoModelo.Checked = False
            chkAnterior2016.Checked = False
        End If
    End Sub
End Class
