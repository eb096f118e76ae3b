' A print-options dialog: the caller sets it up with PopulateForm and assigns PodeImprimir, then
' the user picks a template checkbox and a file format. The CheckedChanged handlers uncheck the
' other templates whenever one is checked, and enable only the radio-button group that belongs to
' it. On print, the choices go into a PrePrintDTO, along with four flags that ComModulos and
' ComModulosSemNotas help derive. The form closes and disposes itself before calling the callback.
Option Strict Off

Imports InovarProfissionalDAL.DTO
Imports InovarProfissionalDAL.DAL
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common

Public Class JEscolherDadosP019
    Inherits InovarMais.Core.Web.FormBase

    Public Sub PopulateForm(PKAluno As Integer, MostraExcel As Boolean, MostraWord As Boolean, MostraModulos As Boolean, MostraModulosMasSemAsNotas As Boolean, MostraNovoModeloImpresso As Boolean, mostraDigitosValidadeCC As Boolean, FKTurma As Integer, mostraNovoModeloPAFC As Boolean)


        Me.rbtExcel.Visible = MostraExcel
        Me.rbtDoc.Visible = MostraWord

        Me.chkNovoModelo.Visible = MostraNovoModeloImpresso
        Me.chkNovoModeloPAFC.Visible = mostraNovoModeloPAFC

        Dim NovoModeloHab = New HabilitacaoService

        ' If the box was already checked, CheckedChanged does not fire, so both group boxes are
        ' also disabled explicitly.
        Me.chkNovoModeloPAFC.Checked = True
        Me.groupBox_Modelo2016.Enabled = False
        Me.groupBox_ModeloAnterior.Enabled = False

        Me.chkModeloAPartir2022.Checked = False

        Dim anoLetivoAlterouDecLei As Integer

        Dim cursoS As New CursoServiceNew
        Dim AnoDecLei As Integer = cursoS.GetAnoLetivoParaPortaria235("", False)
        anoLetivoAlterouDecLei = AnoDecLei

        Dim ts As New TurmaWebService
        Dim anoInicioCurso As Integer =
            ts.GetAnoInicialCursoDaOferta_PelaOfertaOuMatriculaIDTurma(0, 0, FKTurma)

        ' For example, with a cutoff of 2022 and a course starting in 2023, the Decree-Law 139
        ' average is unchecked and hidden, so the print sends False for it. A course starting in
        ' 2021 keeps the option.
        If anoInicioCurso >= anoLetivoAlterouDecLei Then
            chkMediaCursoDecLei139.Checked = False
            chkMediaCursoDecLei139.Visible = False
        End If

    End Sub

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        ' IsValid only requires that one of the four template checkboxes is checked.
        If Not IsValid() Then
            MyMsg.W("Não selecionou um modelo válido", "Impressões")
            Return
        End If
        Dim DTO = New PrePrintDTO
        DTO.CargaModulos = ComModulos()
        ' If no format radio button is checked, Extensao and Formato keep the PrePrintDTO
        ' defaults.
        If Me.rbtExcel.Checked Then
            DTO.Extensao = ".xls"
            DTO.Formato = InovarMais.Core.Shared.DownloadContentType.Excel
        ElseIf Me.rbtDoc.Checked Then
            DTO.Extensao = ".doc"
            DTO.Formato = InovarMais.Core.Shared.DownloadContentType.Word
        ElseIf Me.rbtPDF.Checked Then
            DTO.Extensao = ".pdf"
            DTO.Formato = InovarMais.Core.Shared.DownloadContentType.PDF
        End If

        DTO.ModeloWordAPartir2022 = Me.chkModeloAPartir2022.Checked

        Dim mediaDecLei139 As Boolean = Me.chkMediaCursoDecLei139.Checked
        Dim modulosSemNotas As Boolean = ComModulosSemNotas()
        Dim novoModelo As Boolean = Me.chkNovoModelo.Checked
        Dim novoModeloPAFC As Boolean = Me.chkNovoModeloPAFC.Checked

        ' Every control value is copied into a local before Close and Dispose, so the callback
        ' below never reads the disposed form's controls.
        Me.Close()
        Me.Dispose()

        If Me.PodeImprimir IsNot Nothing Then
            Me.PodeImprimir(DTO, mediaDecLei139, modulosSemNotas, novoModelo, novoModeloPAFC)
        End If
    End Sub

    ''' <summary>
    ''' The PAFC template always carries modules with grades. The 2016 and pre-2016 templates carry
    ''' them only with their grading radio button selected, and the 2022 template returns False.
    ''' </summary>
    Private Function ComModulos() As Boolean
        If Me.chkNovoModeloPAFC.Checked Then
            Return True
        End If
        If Me.chkNovoModelo.Checked AndAlso rbModelo2016_ComClassificacao.Checked Then
            Return True
        End If

        If Me.chkAnterior2016.Checked AndAlso Me.rbModeloAnterior2016_ComClassificacao.Checked Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' True only when the 2016 or pre-2016 template uses its description-only radio button. PAFC
    ''' and 2022 always yield False.
    ''' </summary>
    Private Function ComModulosSemNotas() As Boolean
        If Me.chkNovoModelo.Checked AndAlso Me.rbModelo2016_ApenasDescricao.Checked Then
            Return True
        End If

        If Me.chkAnterior2016.Checked AndAlso Me.rbModeloAnterior2016_ApenasDescricao.Checked Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Called with the DTO, then the Decree-Law 139 average, modules without grades, the 2016
    ''' template and the PAFC template flags, in that order. If it is Nothing, printing closes the
    ''' form and does nothing else.
    ''' </summary>
    Public PodeImprimir As System.Action(Of PrePrintDTO, Boolean, Boolean, Boolean, Boolean)

    Private Function IsValid() As Boolean
        Return Me.chkAnterior2016.Checked OrElse Me.chkNovoModelo.Checked OrElse Me.chkNovoModeloPAFC.Checked OrElse Me.chkModeloAPartir2022.Checked
    End Function

    Private Sub chkNovoModeloPAFC_CheckedChanged(sender As Object, e As EventArgs) Handles chkNovoModeloPAFC.CheckedChanged
        If Me.chkNovoModeloPAFC.Checked Then
            Me.chkNovoModelo.Checked = False
            Me.groupBox_Modelo2016.Enabled = False
            Me.chkAnterior2016.Checked = False
            Me.groupBox_ModeloAnterior.Enabled = False
            Me.chkModeloAPartir2022.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The group follows the box both ways, but the other templates are cleared only on checking.
    ''' </summary>
    Private Sub chkNovoModelo_CheckedChanged(sender As Object, e As EventArgs) Handles chkNovoModelo.CheckedChanged
        Me.groupBox_Modelo2016.Enabled = Me.chkNovoModelo.Checked

        If Me.chkNovoModelo.Checked Then
            Me.chkNovoModeloPAFC.Checked = False
            Me.chkAnterior2016.Checked = False
            Me.groupBox_ModeloAnterior.Enabled = False
            Me.chkModeloAPartir2022.Checked = False
        End If
    End Sub

    Private Sub chkAnterior2016_CheckedChanged(sender As Object, e As EventArgs) Handles chkAnterior2016.CheckedChanged
        Me.groupBox_ModeloAnterior.Enabled = Me.chkAnterior2016.Checked
        If Me.chkAnterior2016.Checked Then
            Me.chkNovoModeloPAFC.Checked = False
            Me.chkNovoModelo.Checked = False
            Me.groupBox_Modelo2016.Enabled = False
            Me.chkModeloAPartir2022.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Checking forces Word output and disables Excel, while unchecking switches to PDF and
    ''' re-enables Excel. All four radio buttons are cleared, so ComModulos and ComModulosSemNotas
    ''' both return False for this template.
    ''' </summary>
    Private Sub chkModeloAPartir2022_CheckedChanged(sender As Object, e As EventArgs) Handles chkModeloAPartir2022.CheckedChanged
        Me.rbtDoc.Checked = Me.chkModeloAPartir2022.Checked
        Me.rbtPDF.Checked = Not Me.chkModeloAPartir2022.Checked
        Me.rbtExcel.Enabled = Not Me.chkModeloAPartir2022.Checked

        If Me.chkModeloAPartir2022.Checked Then
            Me.chkNovoModeloPAFC.Checked = False
            Me.chkNovoModelo.Checked = False
            Me.groupBox_Modelo2016.Enabled = False
            Me.rbModelo2016_ComClassificacao.Checked = False
            Me.rbModelo2016_ApenasDescricao.Checked = False

            Me.chkAnterior2016.Checked = False
            Me.groupBox_ModeloAnterior.Enabled = False
            Me.rbModeloAnterior2016_ComClassificacao.Checked = False
            Me.rbModeloAnterior2016_ApenasDescricao.Checked = False
        End If
    End Sub
End Class
